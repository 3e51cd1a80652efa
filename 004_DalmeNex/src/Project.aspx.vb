' Serves an account's project list page: a sortable, pageable and searchable grid of projects, an
' add/edit panel for one project with its team, and Word, Excel, PDF and CSV exports. Page_Load
' checks the session, reads per-account setup and preferences on every request, and binds the grid
' and all lookup lists only on the first request; a wizard query flag hides the grid and leaves
' just the add panel. Selecting a grid row stores the project key in ViewState("IDExpr"), which is
' what marks edit mode for GetValuse, SaveValues, update, delete and the rate buttons; ClearValue
' removes it to return to add mode. Every save runs GetValuse to copy the controls into
' objProject, SaveValues to persist it, then SaveEmployees to bring the team in line with the
' ticked employees.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text.pdf
Imports System.Text.RegularExpressions
Imports AjaxControlToolkit
Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the account's general preferences, reloaded in every Page_Load; only its page size is
    ''' used, to size the grid on the first request.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Per-account project setup, reloaded in every Page_Load because a new page object is built
    ''' for each request; its flags decide code auto-generation, completed and disabled filtering,
    ''' the client department column and automatic administrator team membership.
    ''' </summary>
    Public objProjectSetup As New TTS.ProjectSetup
    Public objProjectSetups As New TTS.ProjectSetups
    ''' <summary>
    ''' Passed as the last two arguments of every grid query, so the setup flags decide whether
    ''' completed and disabled projects are listed; the exports pass False for both instead.
    ''' </summary>
    Public ShowCompeted As Boolean = False
    Public ShowDisable As Boolean = False
    ''' <summary>
    ''' The project being shown or saved. It does not survive between requests, so SetValue,
    ''' imgupdate_Click and GetValuse rebuild it, and SaveValues replaces it with the saved copy
    ''' whose ProjectId the team and milestone code then use.
    ''' </summary>
    Private objProject As New TTS.Project
    Private objProjects As New TTS.Projects
    Private objProjectRoleBillingRateHistory As New TTS.ProjectRoleBillingRateHistory
    Private objProjectRoleBillingRateHistorys As New TTS.ProjectRoleBillingRateHistorys
    ''' <summary>
    ''' Passed to GetStatus when filling the status radio list; it stays True throughout this class.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' The project table from the latest grid query; DataGrid and both BindGrid overloads overwrite
    ''' it, and DataView objects wrap it for sorting and filtering.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Column list for the on-screen grid. The aliases ClientName, StartDate and ProjectStatusName
    ''' are the names BindGrid(strSearch) filters on, and StartDate comes back as text from CONVERT
    ''' style 107 cut to 12 characters, so searches match the displayed text rather than a date
    ''' value.
    ''' </summary>
    Dim strField() As String = {"tblProject.ProjectId", "tblProject.ID", "tblProject.ProjectCode", "tblProject.ProjectName", "tblClient.ClientName as ClientName", "  LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate", "tblStatus.Name as ProjectStatusName", "tblClientDepartment.DepartmentName"}
    ''' <summary>
    ''' Column list for the exports: it leaves out the ProjectId key and aliases the status as
    ''' ProjectStatus, so exported headers differ from the grid's field names.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblProject.ID", "tblProject.ProjectCode", "tblProject.ProjectName", "tblClient.ClientName as ClientName", "  LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate", "tblStatus.Name as ProjectStatus", "tblClientDepartment.DepartmentName"}
    ''' <summary>
    ''' Outer joins keep projects that have no client, status or client department in the list, with
    ''' empty values for the missing names.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblClient on tblProject.ClientId = tblClient.ClientId", " LEFT OUTER JOIN tblStatus on tblProject.ProjectStatusId = tblStatus.StatusId", " LEFT OUTER JOIN tblClientDepartment on tblProject.ClientDepartmentId = tblClientDepartment.ClientDepartmentId"}
    Dim strEmployeeId As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A request with no session object type goes to the login page, and Response.End stops the
        ' rest of the load from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strEmployeeId = Request.QueryString("EmployeeId")
        ' Both setup objects are fetched on postbacks too, because the event handlers that follow
        ' Page_Load read their flags.
        objProjectSetup = objProjectSetups.GetById(Session("ses_objEmployee").AccountId.ToString)

        If (objProjectSetup.ShowCompletedProjectInProjectList = True) Then
            ShowCompeted = True
        End If

        If (objProjectSetup.ShowDisableProjectInReport = True) Then
            ShowDisable = True
        End If

        ' The code box is locked on every request while auto-generation is on, so the only code
        ' entered is the one GenerateProjectCode writes.
        If (objProjectSetup.AutoGenerateProjectCode = True) Then
            txtProjectCode.Enabled = False
        End If
        LoadTag()
        ' Asks the browser to run setupResponsiveTables after this response; it is registered on
        ' every request, partial postbacks included.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' Lists and grid are bound once; on postbacks their items come back from view state.
        ' ClientDropDown must run before the contact and department lists, which read the selected
        ' client.
        If Not IsPostBack Then
            ' The page size is set once from preferences and then kept by the grid's view state.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim objNavigation = CType(Page.FindControl("tagNavigation"), NavigationTag)
            objNavigation.AddLink("Project", "Project.aspx")
            Dim objMenu As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            objMenu.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
            objMenu.strMenuItem = "Project"
            DataGrid()
            FillStatusRadioList()
            ProjectTypeDropDown()
            ClientDropDown()
            ClientContactDropDown()
            ClientDepartmentDropDown()
            ProjectStatusDropDown()
            TeamLeadDropDown()
            ProjectManagerDropDown()
            TimesheetApprovalTypeDropDown()
            ExpenseApprovalTypeDropDown()
            ProjectBillingTypeDropDown()
            BillingRateTypeDropDown()
            EmployeeCheckBox()
            ' The wizard flag turns the page into a single add form for the new project that
            ' btnWizardSave_Click saves.
            If (Request.QueryString("wizard") = "true") Then
                TransformationToWizard()
            End If
        End If
        ' Hidden at the end of every load; event handlers run after Page_Load, so SetValue,
        ' txtID_TextChanged and ddBillingRateType_SelectedIndexChanged can show them again for
        ' just the response they produce.
        LabID.Visible = False
        btnRoleWisebillingRate.Visible = False
        btnProjectEmployeebillingRate.Visible = False
    End Sub

    ''' <summary>
    ''' Hides the grid, search and every edit, export and navigation control, leaving only
    ''' btnWizardSave on the add panel.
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
        btnProjectEmployeebillingRate.Visible = False
        btnRoleWisebillingRate.Visible = False
        HL_Client.Visible = False
        btnWizardSave.Visible = True
        btnCSV.Visible = False
        btnWord.Visible = False
        btnExcel.Visible = False
        btnPDF.Visible = False
        ' ID rule as in btnAdd_Click. ClearValue empties txtProjectCode, so it runs before the
        ' ID and code are filled in.
        clearvalue()
        Dim ID As Integer = objProjects.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = ID.ToString
        If (objProjectSetup.AutoGenerateProjectCode = True) Then
            GenerateProjectCode()
        End If
    End Sub

    ''' <summary>
    ''' Fills the team checkbox list with the account's employees; each item's value is an
    ''' EmployeeId, which SetEmployee and SaveEmployees match against team records.
    ''' </summary>
    Private Sub EmployeeCheckBox()
        ' ISNULL keeps an employee with no middle initial from getting an empty name, since
        ' concatenating a NULL in SQL Server normally yields NULL.
        Dim listField() As String = {"tblEmployee.EmployeeId", "tblEmployee.ID", "tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '') +' ' + tblEmployee.LastName as Name", "tblEmployee.EmailAddress", "tblDepartment.Name as DepartmentName", "tblLocation.Name as LocationName", "tblStatus.Name as StatusName"}
        Dim listJoin() As String = {" LEFT OUTER JOIN  tblStatus on tblEmployee.StatusId = tblStatus.StatusId", " LEFT OUTER JOIN  tblDepartment on tblEmployee.DepartmentId = tblDepartment.DepartmentId", " LEFT OUTER JOIN  tblLocation on tblEmployee.LocationId = tblLocation.LocationId"}
        Dim objDt As New DataTable
        Dim objEmployees As New TTS.Employees
        objDt = objEmployees.GetEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", listField, listJoin)
        chckEmployees.DataSource = objDt
        chckEmployees.DataTextField = "Name"
        chckEmployees.DataValueField = "EmployeeId"
        chckEmployees.DataBind()
    End Sub

    ''' <summary>
    ''' Runs on every request to configure the shared user controls found by ID; FindControl returns
    ''' Nothing when a control is absent, so each of these tags has to be on the page.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim objHeader As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        objHeader.strHeader = "Projects"
        Dim objFormA As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        objFormA.strHeader = "Project"
        ' The list header control is skipped in wizard mode, where the list itself is hidden.
        If (Request.QueryString("wizard") <> "true") Then
            Dim objFormC As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
            objFormC.strHeader = "Projects"
        End If

    End Sub

    ''' <summary>
    ''' Binds the status radio list; on a lookup failure the exception is placed in the session for
    ''' ErrorPage.aspx, and Response.Redirect ends the request before the binding below runs.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objstatus As New TTS.Status
        Dim list As New ArrayList
        Try
            list = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = list
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' The first status is chosen when the list is bound; ClearValue later selects the second
        ' entry instead.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Picks the radio item whose value equals the given status id string; with no match the
    ''' current selection stays as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intIndex As Integer = 0
        For intIndex = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(intIndex).Value Then
                radStatus.SelectedIndex = intIndex
                Exit For
            End If
        Next
    End Sub

    Private Sub ProjectTypeDropDown()
        Dim objProjectType As New TTS.ProjectType
        Dim objProjectTypes As New TTS.ProjectTypes
        Dim list As New ArrayList
        Try
            ' While no project is selected (IDExpr is Nothing) a fixed id is passed in this
            ' argument, and in edit mode an empty string is; Grd_SelectedIndexChanging sets IDExpr
            ' before SetValue re-runs these lookups, so edit mode always gets the second form.
            list = objProjectTypes.GetProjectTypes(True, "", 0, "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectType.DataSource = list
        ddProjectType.DataValueField = "ProjectTypeId"
        ddProjectType.DataTextField = "Name"
        ddProjectType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the loaded project's type by comparing GUID strings; it does nothing when no project
    ''' is loaded (empty ProjectId) or the id is not in the list.
    ''' </summary>
    Private Sub SetProjectTypeDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddProjectType.Items.Count - 1
                If objProject.ProjectTypeId.ToString = ddProjectType.Items(i).Value Then
                    ddProjectType.SelectedIndex = i
                    ddProjectType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds the account's clients; the same add/edit argument switch as ProjectTypeDropDown
    ''' applies.
    ''' </summary>
    Private Sub ClientDropDown()
        Dim objClient As New TTS.Client
        Dim objClients As New TTS.Clients
        Dim list As New ArrayList
        Try
            list = objClients.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0, "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' With no clients at all, a link to the client page is shown, carrying Re=Project in the
        ' query string.
        If (list.Count = 0) Then
            HL_Client.Visible = True
            HL_Client.NavigateUrl = "Client.aspx?Re=Project"
        End If
        ddClient.DataSource = list
        ddClient.DataValueField = "ClientId"
        ddClient.DataTextField = "ClientName"
        ddClient.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the project's client in the list; same pattern and empty-ProjectId guard as the
    ''' other Set...Dropdown methods.
    ''' </summary>
    Private Sub SetClientDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddClient.Items.Count - 1
                If objProject.ClientId.ToString = ddClient.Items(i).Value Then
                    ddClient.SelectedIndex = i
                    ddClient.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds the contacts of whichever client is selected at the time, so it has to be called again
    ''' whenever ddClient changes.
    ''' </summary>
    Private Sub ClientContactDropDown()
        Dim objClientContact As New TTS.ClientContact
        Dim objClientContacts As New TTS.ClientContacts
        Dim list As New ArrayList
        Try
            ' SelectedItem is Nothing for an empty client list, so the lookup is skipped and
            ' binding the empty list clears any old contacts.
            If (ddClient.Items.Count > 0) Then
                list = objClientContacts.GetClientContacts(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", ddClient.SelectedItem.Value, IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "")
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddClientContact.DataSource = list
        ddClientContact.DataValueField = "ClientContactId"
        ddClientContact.DataTextField = "FullName"
        ddClientContact.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the project's contact by GUID string; a contact absent from the current client's
    ''' list leaves the default.
    ''' </summary>
    Private Sub SetClientContactDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddClientContact.Items.Count - 1
                If objProject.ClientContactId.ToString = ddClientContact.Items(i).Value Then
                    ddClientContact.SelectedIndex = i
                    ddClientContact.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds the departments of the selected client; as with contacts, an empty client list leaves
    ''' this list empty.
    ''' </summary>
    Private Sub ClientDepartmentDropDown()
        Dim objClientDepartment As New TTS.ClientDepartment
        Dim objClientDepartments As New TTS.ClientDepartments
        Dim list As New ArrayList
        Try
            If (ddClient.Items.Count > 0) Then
                list = objClientDepartments.GetClientDepartments(True, "", 0, "", "", "", ddClient.SelectedItem.Value, IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddClientDepartment.DataSource = list
        ddClientDepartment.DataValueField = "ClientDepartmentId"
        ddClientDepartment.DataTextField = "DepartmentName"
        ddClientDepartment.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the project's client department by GUID string when a project is loaded.
    ''' </summary>
    Private Sub SetClientDepartmentDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddClientDepartment.Items.Count - 1
                If objProject.ClientDepartmentId.ToString = ddClientDepartment.Items(i).Value Then
                    ddClientDepartment.SelectedIndex = i
                    ddClientDepartment.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds the project status choices; unlike the other lookups, it passes neither the account
    ''' nor the add/edit switch, only a fixed id argument.
    ''' </summary>
    Private Sub ProjectStatusDropDown()
        Dim objStatus As New TTS.Status
        Dim objStatuss As New TTS.Statuss
        Dim list As New ArrayList
        Try
            list = objStatuss.GetStatuss(True, "", "", "ad704304-b4be-4d04-a351-2bf0da6c57c7", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectStatus.DataSource = list
        ddProjectStatus.DataValueField = "StatusId"
        ddProjectStatus.DataTextField = "Name"
        ddProjectStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the project's status; ClearValue instead sets a fixed status value for add mode.
    ''' </summary>
    Private Sub SetProjectStatusDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddProjectStatus.Items.Count - 1
                If objProject.ProjectStatusId.ToString = ddProjectStatus.Items(i).Value Then
                    ddProjectStatus.SelectedIndex = i
                    ddProjectStatus.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds the account's employees as team lead choices; ProjectManagerDropDown runs the same
    ''' query for the manager list.
    ''' </summary>
    Private Sub TeamLeadDropDown()
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim list As New ArrayList
        Try
            list = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTeamLead.DataSource = list
        ddTeamLead.DataValueField = "EmployeeId"
        ddTeamLead.DataTextField = "FullName"
        ddTeamLead.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored team lead by employee id string when a project is loaded.
    ''' </summary>
    Private Sub SetTeamLeadDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddTeamLead.Items.Count - 1
                If objProject.TeamLeadId.ToString = ddTeamLead.Items(i).Value Then
                    ddTeamLead.SelectedIndex = i
                    ddTeamLead.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same employee query as TeamLeadDropDown, bound to the manager list.
    ''' </summary>
    Private Sub ProjectManagerDropDown()
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim list As New ArrayList
        Try
            list = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectManager.DataSource = list
        ddProjectManager.DataValueField = "EmployeeId"
        ddProjectManager.DataTextField = "FullName"
        ddProjectManager.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored project manager when a project is loaded.
    ''' </summary>
    Private Sub SetProjectManagerDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddProjectManager.Items.Count - 1
                If objProject.ProjectManagerId.ToString = ddProjectManager.Items(i).Value Then
                    ddProjectManager.SelectedIndex = i
                    ddProjectManager.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds the approval types for timesheets; the expense list below is filled by the same call.
    ''' </summary>
    Private Sub TimesheetApprovalTypeDropDown()
        Dim objApproval As New TTS.Approval
        Dim objApprovals As New TTS.Approvals
        Dim list As New ArrayList
        Try
            list = objApprovals.GetApprovals(True, "", False, "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTimesheetApprovalType.DataSource = list
        ddTimesheetApprovalType.DataValueField = "ApprovalId"
        ddTimesheetApprovalType.DataTextField = "Name"
        ddTimesheetApprovalType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored timesheet approval type by GUID string.
    ''' </summary>
    Private Sub SetTimesheetApprovalTypeDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddTimesheetApprovalType.Items.Count - 1
                If objProject.TimesheetApprovalTypeId.ToString = ddTimesheetApprovalType.Items(i).Value Then
                    ddTimesheetApprovalType.SelectedIndex = i
                    ddTimesheetApprovalType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same approval query as the timesheet list, bound separately so each can hold its own
    ''' selection.
    ''' </summary>
    Private Sub ExpenseApprovalTypeDropDown()
        Dim objApproval As New TTS.Approval
        Dim objApprovals As New TTS.Approvals
        Dim list As New ArrayList
        Try
            list = objApprovals.GetApprovals(True, "", False, "", IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddExpenseApprovalType.DataSource = list
        ddExpenseApprovalType.DataValueField = "ApprovalId"
        ddExpenseApprovalType.DataTextField = "Name"
        ddExpenseApprovalType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored expense approval type by GUID string.
    ''' </summary>
    Private Sub SetExpenseApprovalTypeDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddExpenseApprovalType.Items.Count - 1
                If objProject.ExpenseApprovalTypeId.ToString = ddExpenseApprovalType.Items(i).Value Then
                    ddExpenseApprovalType.SelectedIndex = i
                    ddExpenseApprovalType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Binds billing types; the query takes no account or status argument, so every account sees
    ''' the same call.
    ''' </summary>
    Private Sub ProjectBillingTypeDropDown()
        Dim objProjectBillingType As New TTS.ProjectBillingType
        Dim objProjectBillingTypes As New TTS.ProjectBillingTypes
        Dim list As New ArrayList
        Try
            list = objProjectBillingTypes.GetProjectBillingTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectBillingType.DataSource = list
        ddProjectBillingType.DataValueField = "ProjectBillingTypeId"
        ddProjectBillingType.DataTextField = "Name"
        ddProjectBillingType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored project billing type when a project is loaded.
    ''' </summary>
    Private Sub SetProjectBillingTypeDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddProjectBillingType.Items.Count - 1
                If objProject.ProjectBillingTypeId.ToString = ddProjectBillingType.Items(i).Value Then
                    ddProjectBillingType.SelectedIndex = i
                    ddProjectBillingType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Binds billing rate types; the chosen id decides which rate button is shown in SetValue and
    ''' ddBillingRateType_SelectedIndexChanged.
    ''' </summary>
    Private Sub BillingRateTypeDropDown()
        Dim objBillingRateType As New TTS.BillingRateType
        Dim objBillingRateTypes As New TTS.BillingRateTypes
        Dim list As New ArrayList
        Try
            list = objBillingRateTypes.GetBillingRateTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddBillingRateType.DataSource = list
        ddBillingRateType.DataValueField = "BillingRateTypeId"
        ddBillingRateType.DataTextField = "Name"
        ddBillingRateType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored billing rate type when a project is loaded.
    ''' </summary>
    Private Sub SetBillingRateTypeDropdown()
        If Not (objProject.ProjectId = System.Guid.Empty) Then
            Dim i As Integer = 0
            For i = 0 To ddBillingRateType.Items.Count - 1
                If objProject.BillingRateTypeId.ToString = ddBillingRateType.Items(i).Value Then
                    ddBillingRateType.SelectedIndex = i
                    ddBillingRateType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads and binds the account's full project list with no sort, then shows a message when it
    ''' is empty; used on first load and after update, delete and save.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", ShowCompeted, ShowDisable)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' Column 5 is hidden by position, so moving grid columns in the markup changes which one
        ' this hides; every rebind path here repeats the check.
        If (objProjectSetup.ShowClientDepartmentInProject = False) Then
            Grd.Columns(5).Visible = False
        End If
        If (dt.Rows.Count <= 0) Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Project found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Paging re-queries through BindGrid(), keeping the stored sort but not an active search, and
    ''' clears the search box to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        If (objProjectSetup.ShowClientDepartmentInProject = False) Then
            Grd.Columns(5).Visible = False
        End If
        ' Resets the form to add mode, so a project open for editing is closed when the page
        ' changes.
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The row's data key becomes IDExpr, the edit-mode marker read by save, update, delete and
        ' the rate buttons; it must be set before SetValue so the lookups inside are rebuilt in
        ' their edit-mode form.
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column flips direction and a new column starts ascending; for example
        ' ProjectName gives " ASC", ProjectName again " DESC", then ClientName " ASC". The leading
        ' space matters because BindGrid joins the type straight onto the column name.
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not (Me.ViewState("sortExprType") Is Nothing) Then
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
        If (objProjectSetup.ShowClientDepartmentInProject = False) Then
            Grd.Columns(5).Visible = False
        End If
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Re-reads the projects from the database on each call and wraps them in a DataView with the
    ''' stored sort, such as "ProjectName DESC"; the sort expression must name a column of the
    ''' returned table.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", ShowCompeted, ShowDisable)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not Me.ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Re-reads the projects and returns a view filtered by the search text; the stored sort is
    ''' dropped, and DepartmentName is not among the searched columns.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", ShowCompeted, ShowDisable)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        Dim strResult As String = strSearch
        ' Non-digits are stripped to get a number to match the ID column: "PRJ-12" gives 12, so ID
        ' 12 also matches. Text with no digits, or with more digits than an Integer holds, fails
        ' TryParse and leaves Number at 0.
        Dim objIntPattern As New Regex("[^0-9]")
        strResult = objIntPattern.Replace(strResult, "")
        Dim Number As Integer
        Int32.TryParse(strResult, Number)
        ' Single quotes are doubled for the filter's string literal, and [, ], * and % are each
        ' wrapped in brackets so LIKE treats them as plain text; "50%" becomes "50[%]".
        Dim strFilterValue As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' Each text column is matched as a contains-search (the pattern has % on both sides), and
        ' the alternatives are joined with Or, so a row matching any one of them is kept.
        dv.RowFilter = "ProjectCode LIKE '%" & strFilterValue & "%'" & " Or ProjectName LIKE '%" & strFilterValue & "%'" & " Or ClientName LIKE '%" & strFilterValue & "%'" & " Or StartDate LIKE '%" & strFilterValue & "%'" & " Or ProjectStatusName LIKE '%" & strFilterValue & "%'" & " Or " & "ID" & " in (" & Number & ")"
        Return dv
    End Function

    ''' <summary>
    ''' Returns the form to add mode: inputs blanked, lists unselected and IDExpr removed, so the
    ''' update and delete handlers do nothing and the next save creates a project.
    ''' </summary>
    Private Sub ClearValue()
        chckEmployees.SelectedIndex = -1
        ddProjectType.SelectedIndex = -1
        ddClient.SelectedIndex = -1
        ddClientContact.SelectedIndex = -1
        ddClientDepartment.SelectedIndex = -1
        txtProjectCode.Text = ""
        txtProjectName.Text = ""
        txtProjectDescription.Text = ""
        txtStartDate.Text = ""
        txtDueDate.Text = ""
        ' SelectedValue must name an item that exists in the bound status list.
        ddProjectStatus.SelectedValue = "9f1e3063-104b-4e53-b868-5f14445df439"
        ddTeamLead.SelectedIndex = -1
        ddProjectManager.SelectedIndex = -1
        ddTimesheetApprovalType.SelectedIndex = -1
        ddExpenseApprovalType.SelectedIndex = -1
        txtDuration.Text = ""
        chkCompleted.Checked = False
        txtDefaultBillingRate.Text = ""
        ddProjectBillingType.SelectedIndex = -1
        ddBillingRateType.SelectedIndex = -1
        ' Selects the second status entry, unlike FillStatusRadioList, which selects the first.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing
        ' In wizard mode the ID box and button visibility are left alone; TransformationToWizard
        ' fills the ID itself after this call.
        If (Request.QueryString("wizard") <> "true") Then
            imgSave.Visible = True
            btnSaveMore.Visible = True
            imgDelete.Visible = False
            imgupdate.Visible = False
            ' A DropDownList with SelectedIndex -1 still reports its first item as SelectedItem,
            ' so this fills in the first client's default billing rate.
            UpdateDefaultValue(True)
            txtID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Loads one project, rebuilds every lookup list, then copies the stored values into the
    ''' controls and turns the panel into edit mode with delete and update shown.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProject = objProjects.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        FillStatusRadioList()
        ProjectTypeDropDown()
        ClientDropDown()
        ClientContactDropDown()
        ClientDepartmentDropDown()
        ProjectStatusDropDown()
        TeamLeadDropDown()
        ProjectManagerDropDown()
        TimesheetApprovalTypeDropDown()
        ExpenseApprovalTypeDropDown()
        ProjectBillingTypeDropDown()
        BillingRateTypeDropDown()
        ' An ID of 0 is shown as an empty box, the inverse of GetValuse storing 0 for a blank ID.
        txtID.Text = IIf(objProject.ID = 0, "", objProject.ID)
        SetProjectTypeDropdown()
        SetClientDropdown()
        SetClientContactDropdown()
        SetClientDepartmentDropdown()
        txtProjectCode.Text = objProject.ProjectCode.ToString
        txtProjectName.Text = objProject.ProjectName.ToString
        txtProjectDescription.Text = objProject.ProjectDescription.ToString
        ' The placeholder date that GetValuse stores for a blank box is shown as empty, so a saved
        ' blank date stays blank.
        txtStartDate.Text = IIf(objProject.StartDate = #1/1/1900#, "", objProject.StartDate.ToShortDateString)
        txtDueDate.Text = IIf(objProject.DueDate = #1/1/1900#, "", objProject.DueDate.ToShortDateString)
        SetProjectStatusDropdown()
        SetTeamLeadDropdown()
        SetProjectManagerDropdown()
        SetTimesheetApprovalTypeDropdown()
        SetExpenseApprovalTypeDropdown()
        ' Zero duration and zero default rate display as blank, mirroring how GetValuse turns
        ' blanks into 0.
        txtDuration.Text = IIf(objProject.Duration = 0, "", objProject.Duration)
        chkCompleted.Checked = objProject.Completed
        txtDefaultBillingRate.Text = IIf(objProject.DefaultBillingRate = 0, "", objProject.DefaultBillingRate)
        SetProjectBillingTypeDropdown()
        SetBillingRateTypeDropdown()
        SetValuesStatus(objProject.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' Each of two fixed billing rate type ids shows its own rate button; any other type hides
        ' both. ddBillingRateType_SelectedIndexChanged applies the same rule when the user changes
        ' the type.
        If (objProject.BillingRateTypeId.ToString = "bbf896c5-ba2d-433b-9954-d3a6bae7eab1") Then
            btnRoleWisebillingRate.Visible = True
        ElseIf (objProject.BillingRateTypeId.ToString <> "bbf896c5-ba2d-433b-9954-d3a6bae7eab1") Then
            btnRoleWisebillingRate.Visible = False
        End If
        If (objProject.BillingRateTypeId.ToString = "277647d0-0823-4b9b-a0c7-670fb9d9b1fd") Then
            btnProjectEmployeebillingRate.Visible = True
        ElseIf (objProject.BillingRateTypeId.ToString <> "277647d0-0823-4b9b-a0c7-670fb9d9b1fd") Then
            btnProjectEmployeebillingRate.Visible = False
        End If
        ' The project name is JavaScript-string-encoded before it goes into the confirm prompt, so
        ' quotes or backslashes in a name do not break the script.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Project named " & HttpUtility.JavaScriptStringEncode(objProject.ProjectName) & " ?')"
        SetEmployee()
    End Sub

    ''' <summary>
    ''' Ticks the employees who have a team record for the loaded project; a team member missing
    ''' from the checkbox list is skipped because FindByValue returns Nothing.
    ''' </summary>
    Private Sub SetEmployee()
        Dim objProjectTeams As New TTS.ProjectTeams
        Dim ProjectTeams As New ArrayList
        ProjectTeams = objProjectTeams.GetProjectTeams(True, "", objProject.ProjectId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        If (ProjectTeams.Count <> 0) Then
            For Each objTeam As TTS.ProjectTeam In ProjectTeams
                Dim listitem As System.Web.UI.WebControls.ListItem = chckEmployees.Items.FindByValue(objTeam.EmployeeId.ToString)
                If Not (listitem Is Nothing) Then
                    listitem.Selected = True
                End If
            Next
        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' A blank search box shows the full list with the stored sort; anything else goes through
        ' the filter overload.
        If (strSearch.Length > 0) Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        If (objProjectSetup.ShowClientDepartmentInProject = False) Then
            Grd.Columns(5).Visible = False
        End If
        ' Any open edit is dropped so the panel matches the rebound list.
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        ' Runs only in edit mode. The project is reloaded first so fields the form does not cover
        ' keep their stored values before GetValuse overwrites the rest.
        If Not (Me.ViewState("IDExpr") Is Nothing) Then
            Try
                objProject = objProjects.GetById(Me.ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' Order matters: SaveValues needs the values GetValuse set, and SaveEmployees needs
            ' the ProjectId of the saved project.
            GetValuse(True)
            SaveValues()
            SaveEmployees()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Builds the next code as prefix, optional current year and a number one above the highest
    ''' number found in the account's existing codes, each part joined by a dash.
    ''' </summary>
    Private Sub GenerateProjectCode()

        Dim strPrefix As String = ""
        Dim strYear As String = ""
        Dim intMaxNumber As Integer = 0

        Dim allocated As New ArrayList
        allocated = objProjects.GetAllProjectCode(Session("ses_objEmployee").AccountId.ToString)
        For Each objRst As TTS.Project In allocated
            Dim strtemp As String = objRst.ProjectCode
            ' Two cuts drop up to two dash-separated leading parts: "ABC-X-17" becomes "17",
            ' "ABC-17" becomes "17" (the second IndexOf returns -1, so Substring(0) keeps
            ' everything), and a code with no dash stays whole.
            strtemp = strtemp.Substring(strtemp.IndexOf("-") + 1)
            strtemp = strtemp.Substring(strtemp.IndexOf("-") + 1)
            ' A code whose remainder is not a whole number, such as one typed by hand, is skipped.
            Dim intVal As Integer
            If Integer.TryParse(strtemp, intVal) AndAlso intVal > intMaxNumber Then
                intMaxNumber = intVal
            End If
        Next

        ' With no parsable codes the maximum stays 0, so the first code ends in 1.
        intMaxNumber = intMaxNumber + 1

        If objProjectSetup.IncludeCurrentYearInProjectCode = True Then
            strYear = System.DateTime.Now.Year.ToString
        End If

        If Not objProjectSetup.ProjectCodePrefix = "" Then
            strPrefix = objProjectSetup.ProjectCodePrefix
        End If

        ' For example, prefix "ABC", year on and highest existing number 17 give "ABC-<year>-18";
        ' with no prefix and the year off the code is just "18". Numbers are taken from all codes
        ' whatever their prefix or year, so they do not restart each year.
        txtProjectCode.Text = IIf(Not strPrefix = "", strPrefix & "-", "") + IIf(Not strYear = "", strYear & "-", "") + intMaxNumber.ToString
    End Sub

    ''' <summary>
    ''' Opens the panel in add mode with a suggested ID and, when enabled, a generated code.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        clearvalue()
        ' The suggested ID is one more than IDCheck returns for the account; 41 gives "42".
        Dim ID As Integer = objProjects.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = ID.ToString
        If (objProjectSetup.AutoGenerateProjectCode = True) Then
            GenerateProjectCode()
        End If
        upAddIn.Visible = True
    End Sub

    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgDelete.Click
        ' Deletes the selected project and its child records for this account, then closes the
        ' panel and rebinds the list; the confirm prompt was attached in SetValue.
        If Not (Me.ViewState("IDExpr") Is Nothing) Then
            Try
                objProjects.DeleteProjectAndChildRecord(Me.ViewState("IDExpr").ToString, Session("ses_objEmployee").AccountId.ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves a new project and its team. The administrators are added after SaveEmployees so that
    ''' their check reads a team that already holds the ticked employees and skips anyone already in
    ''' it.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        SaveEmployees()
        If objProjectSetup.AutomaticallyIncludeAdministratorInProjectTeam Then
            IncludeAdministratorinProjectTeam()
        End If
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Same save sequence as imgSave_Click, but the panel stays open and is prepared for the next
    ''' project with a fresh ID and code, as btnAdd_Click does.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        SaveEmployees()
        If objProjectSetup.AutomaticallyIncludeAdministratorInProjectTeam Then
            IncludeAdministratorinProjectTeam()
        End If
        ClearValue()
        Dim ID As Integer = objProjects.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = ID.ToString
        If (objProjectSetup.AutoGenerateProjectCode = True) Then
            GenerateProjectCode()
        End If
        DataGrid()
    End Sub

    ''' <summary>
    ''' Brings the project's team records in line with the ticked employees: ticked employees
    ''' without a record get one, unticked employees with a record have that record's status changed
    ''' and saved rather than deleted, and ticked employees who already have a record are left
    ''' untouched.
    ''' </summary>
    Private Sub SaveEmployees()
        Dim objProjectTeams As New TTS.ProjectTeams
        Dim ProjectTeams As New ArrayList
        ProjectTeams = objProjectTeams.GetProjectTeams(True, "", objProject.ProjectId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        ' A project with no team records yet simply gets a new record for each ticked employee.
        If (ProjectTeams.Count = 0) Then
            For intcount = 0 To chckEmployees.Items.Count - 1
                Dim listitem As System.Web.UI.WebControls.ListItem = chckEmployees.Items(intcount)
                If (listitem.Selected = True) Then
                    Dim ObjProjectTeam As New TTS.ProjectTeam
                    ObjProjectTeam.AccountId = Session("ses_objEmployee").AccountId
                    ObjProjectTeam.EmployeeId = System.Guid.Parse(listitem.Value)
                    ' CreatedById is taken from the ticked employee's own id here, whereas
                    ' IncludeAdministratorinProjectTeam uses the signed-in employee.
                    ObjProjectTeam.CreatedById = System.Guid.Parse(listitem.Value)
                    ' Server time is converted into the signed-in employee's time zone;
                    ' FindSystemTimeZoneById throws TimeZoneNotFoundException for an id the server
                    ' does not know.
                    ObjProjectTeam.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ObjProjectTeam.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                    ObjProjectTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ObjProjectTeam.ProjectId = objProject.ProjectId
                    objProjectTeams.Save(ObjProjectTeam, True, True)
                End If
            Next
        Else
            For intcount = 0 To chckEmployees.Items.Count - 1
                Dim listitem As System.Web.UI.WebControls.ListItem = chckEmployees.Items(intcount)
                If (listitem.Selected = True) Then
                    Dim AvailableStatus As Boolean = True
                    ' Scans all team records with no early exit, so any record for the employee
                    ' marks them as already present.
                    For Each objTeam As TTS.ProjectTeam In ProjectTeams
                        If (listitem.Value = objTeam.EmployeeId.ToString) Then
                            AvailableStatus = False
                        End If
                    Next
                    If (AvailableStatus = True) Then
                        Dim ObjProjectTeam As New TTS.ProjectTeam
                        ObjProjectTeam.AccountId = Session("ses_objEmployee").AccountId
                        ObjProjectTeam.EmployeeId = System.Guid.Parse(listitem.Value)
                        ObjProjectTeam.CreatedById = System.Guid.Parse(listitem.Value)
                        ObjProjectTeam.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        ObjProjectTeam.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                        ObjProjectTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        ObjProjectTeam.ProjectId = objProject.ProjectId
                        objProjectTeams.Save(ObjProjectTeam, True, True)
                    End If
                Else
                    ' Only the first team record found for an unticked employee gets the new
                    ' status, because of the Exit For below.
                    For Each objTeam As TTS.ProjectTeam In ProjectTeams
                        If (listitem.Value = objTeam.EmployeeId.ToString) Then
                            Dim ObjProjectTeam As New TTS.ProjectTeam
                            ObjProjectTeam = objProjectTeams.GetById(objTeam.ProjectTeamId.ToString)
                            ObjProjectTeam.StatusId = System.Guid.Parse("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                            ObjProjectTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            objProjectTeams.Save(ObjProjectTeam, True, True)
                            Exit For
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds to the team every employee who holds a fixed role in this account and has no team
    ''' record yet for the project.
    ''' </summary>
    Private Sub IncludeAdministratorinProjectTeam()
        Dim objProjectTeams As New TTS.ProjectTeams
        Dim ProjectTeams As New ArrayList
        ' The team is read once before the loop, so only records that existed before this call
        ' count as already present.
        ProjectTeams = objProjectTeams.GetProjectTeams(True, "", objProject.ProjectId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        Dim EmployeeRoles As New ArrayList
        Dim EmployeeRoless As New TTS.EmployeeRoles
        EmployeeRoles = EmployeeRoless.GetEmployeeRoles("", "", "40660cae-ea8f-420c-966f-eb0d1eb4a023", Session("ses_objEmployee").AccountId.ToString, "", "", "")
        For Each objEmployeeRole As TTS.EmployeeRole In EmployeeRoles
            Dim AvailablePersonal As Boolean = True
            For Each objTeam As TTS.ProjectTeam In ProjectTeams
                If (objTeam.EmployeeId = objEmployeeRole.EmployeeId) Then
                    AvailablePersonal = False
                End If
            Next
            If (AvailablePersonal = True) Then
                Dim ObjProjectTeam As New TTS.ProjectTeam
                ObjProjectTeam.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                ObjProjectTeam.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
                ObjProjectTeam.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ObjProjectTeam.EmployeeId = objEmployeeRole.EmployeeId
                ObjProjectTeam.ProjectId = objProject.ProjectId
                ObjProjectTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ObjProjectTeam.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objProjectTeams.Save(ObjProjectTeam, True, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the form into objProject. Edit mode (IDExpr set) stamps modification details and
    ''' applies a status change; add mode stamps the status and creation details. Both modes then
    ''' copy the shared fields.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Not (Me.ViewState("IDExpr") Is Nothing) Then
            objProject.ProjectId = New Guid(Me.ViewState("IDExpr").ToString)
            ' When the chosen radio status differs from the stored one, SetStatusGUID's returned
            ' project replaces objProject, and the assignments that follow are made on that
            ' returned object.
            If Not objProject.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objProject = objProjects.SetStatusGUID(Me.ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            objProject.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProject.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objProject.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProject.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProject.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objProject.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objProject.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' IIf evaluates both branches and the text converts implicitly to the numeric property, so
        ' the ID box has to be blank or numeric.
        objProject.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objProject.ProjectTypeId = DropDownValue(ddProjectType)
        objProject.ClientId = DropDownValue(ddClient)
        objProject.ClientContactId = DropDownValue(ddClientContact)
        objProject.ClientDepartmentId = DropDownValue(ddClientDepartment)
        objProject.ProjectCode = txtProjectCode.Text.ToString
        objProject.ProjectName = txtProjectName.Text.ToString
        objProject.ProjectDescription = txtProjectDescription.Text.ToString
        ' Blank dates become the placeholder date that SetValue shows as empty; any other text is
        ' converted to a date using the server's culture.
        objProject.StartDate = IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text)
        objProject.DueDate = IIf(txtDueDate.Text = "", #1/1/1900#, txtDueDate.Text)
        objProject.ProjectStatusId = DropDownValue(ddProjectStatus)
        objProject.TeamLeadId = DropDownValue(ddTeamLead)
        objProject.ProjectManagerId = DropDownValue(ddProjectManager)
        objProject.TimesheetApprovalTypeId = DropDownValue(ddTimesheetApprovalType)
        objProject.ExpenseApprovalTypeId = DropDownValue(ddExpenseApprovalType)
        ' Blank duration and rate become 0; non-numeric text would fail the implicit conversion.
        objProject.Duration = IIf(txtDuration.Text = "", 0, txtDuration.Text)
        objProject.Completed = chkCompleted.Checked
        objProject.DefaultBillingRate = IIf(txtDefaultBillingRate.Text = "", 0, txtDefaultBillingRate.Text)
        objProject.ProjectBillingTypeId = DropDownValue(ddProjectBillingType)
        objProject.BillingRateTypeId = DropDownValue(ddBillingRateType)
        ' A ticked Completed box overrides the status chosen in the project status list with a
        ' fixed status id.
        If chkCompleted.Checked = True Then
            objProject.ProjectStatusId = New Guid("ccbf1238-d5e8-4ba5-a709-e554c8ff19af")
        End If
    End Sub

    Private Sub SaveValues()
        Try
            ' Save's result replaces objProject, which is how a new project's generated ProjectId
            ' reaches CreateDummyMilestone, SaveEmployees and the wizard redirect. Only
            ' TSException is caught here; other exceptions propagate to the caller.
            objProject = objProjects.Save(objProject, True, True)
            ' A "Default" milestone is added after a new project's save (add mode, IDExpr not set).
            If Me.ViewState("IDExpr") Is Nothing Then CreateDummyMilestone()
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a "Default" milestone to the just-saved project, taking account, creator, creation and
    ''' status-change dates from it and using its due date as the milestone date, which is the
    ''' placeholder date when no due date was entered.
    ''' </summary>
    Private Sub CreateDummyMilestone()
        Dim objProjectMilestone As New TTS.ProjectMilestone
        Dim objProjectMilestones As New TTS.ProjectMilestones
        ' The milestone ID is one more than IDCheck returns for this account and project, so
        ' numbering is per project.
        Dim ID As Integer = objProjectMilestones.IDCheck(Session("ses_objEmployee").AccountId.ToString, objProject.ProjectId.ToString) + 1
        objProjectMilestone.AccountId = objProject.AccountId
        objProjectMilestone.Comments = "Default"
        objProjectMilestone.Completed = False
        objProjectMilestone.CreatedById = objProject.CreatedById
        objProjectMilestone.CreationDate = objProject.CreationDate
        objProjectMilestone.ID = ID
        objProjectMilestone.MilestoneDate = objProject.DueDate
        objProjectMilestone.MilestoneDescription = "Default"
        objProjectMilestone.ProjectId = objProject.ProjectId
        objProjectMilestone.StatusChangeDate = objProject.StatusChangeDate
        objProjectMilestone.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
        objProjectMilestones.Save(objProjectMilestone, True, True)
    End Sub

    ''' <summary>
    ''' Returns the selected item's value as a Guid; for an empty list the function ends without
    ''' Return, so Visual Basic yields the default, Guid.Empty.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Renders the account's project list as an HTML table into a string and sends it as a .doc
    ''' attachment, which Word opens as HTML. The export uses the export column list and passes
    ''' False for both filter flags instead of ShowCompeted and ShowDisable.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click

        Dim response As HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using stringWrite As New System.IO.StringWriter()
            Using htmlWrite As New HtmlTextWriter(stringWrite)
                Dim datalist As New DataGrid()
                Try
                    datalist.DataSource = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", False, False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                datalist.DataBind()
                datalist.RenderControl(htmlWrite)
                response.Write(stringWrite.ToString())
                ' End stops the page's own rendering so the response holds only the export.
                response.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML-table export as btnWord_Click, sent with the Excel content type and an .xls name
    ''' so Excel opens the HTML.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click

        Dim response As HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using stringWriter As New System.IO.StringWriter()
            Using htmlWriter As New HtmlTextWriter(stringWriter)
                Dim datalist As New DataGrid()
                Try
                    datalist.DataSource = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", False, False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                datalist.DataBind()
                datalist.RenderControl(htmlWriter)
                response.Write(stringWriter.ToString())
                response.[End]()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Renders the same HTML table, then has iTextSharp's HTMLWorker parse it into a PDF written
    ''' straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click

        Dim response As HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using stringWriter As New System.IO.StringWriter()
            Using htmlWriter As New HtmlTextWriter(stringWriter)
                Dim datalist As New DataGrid()
                Try
                    datalist.DataSource = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", False, False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                datalist.DataBind()
                datalist.RenderControl(htmlWriter)
                Dim sr As New StringReader(stringWriter.ToString())
                ' A4 page with 10-point left, right and top margins and no bottom margin.
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Closing the document finishes the PDF on the output stream; it has to happen
                ' before Response.End.
                pdfDoc.Close()
                response.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes the export query as CSV: a header line of column names, then one line per row, every
    ''' line ending in a trailing comma before CRLF. The local dt hides the class field of the same
    ''' name.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt As New DataTable
        Dim sb As New StringBuilder()
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, "", False, False)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For k = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        sb.Append(vbCr & vbLf)
        For i = 0 To dt.Rows.Count - 1
            For k = 0 To dt.Columns.Count - 1
                ' Each value is quoted with inner quotes doubled: He said "hi" becomes "He said
                ' ""hi""", with a trailing comma.
                sb.Append("""" & dt.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' A new client reloads its contacts and departments and refills the default billing rate from
    ''' that client, which replaces a rate typed earlier, in edit mode as well.
    ''' </summary>
    Private Sub ddClient_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddClient.SelectedIndexChanged
        ClientContactDropDown()
        ClientDepartmentDropDown()
        UpdateDefaultValue()
    End Sub

    ''' <summary>
    ''' With IsNew True and at least one client, copies the selected client's default billing rate
    ''' into the rate box; with IsNew False it does nothing.
    ''' </summary>
    Private Sub UpdateDefaultValue(Optional IsNew As Boolean = True)
        If IsNew AndAlso (ddClient.Items.Count > 0) Then
            Dim objClient As New TTS.Client()
            Dim Client As New TTS.Clients()

            objClient = Client.GetById(ddClient.SelectedItem.Value)

            txtDefaultBillingRate.Text = objClient.DefaultBillingRate
        End If
    End Sub


    ''' <summary>
    ''' Runs after Page_Load has hidden LabID, so the label shows only in the response to this
    ''' change.
    ''' </summary>
    Protected Sub txtID_TextChanged(sender As Object, e As EventArgs)
        ' LabID is shown whenever IDCheck returns True for the typed number. A non-numeric entry is
        ' not checked.
        Dim intID As Integer
        If Integer.TryParse(txtID.Text.ToString, intID) AndAlso objProjects.IDCheck(intID, Session("ses_objEmployee").AccountId.ToString) Then
            LabID.Visible = True
        Else
            LabID.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the per-role rate page for the selected project; the button is shown only after a
    ''' project is loaded, and IDExpr has to be set or ToString fails on Nothing.
    ''' </summary>
    Private Sub btnRoleWisebillingRate_Click(sender As Object, e As EventArgs) Handles btnRoleWisebillingRate.Click
        Response.Redirect("ProjectRoleRate.aspx?ProjectId=" & Me.ViewState("IDExpr").ToString)
    End Sub

    ''' <summary>
    ''' Opens the per-employee rate page for the selected project, passing IDExpr in the same way.
    ''' </summary>
    Private Sub btnProjectEmployeebillingRate_Click(sender As Object, e As EventArgs) Handles btnProjectEmployeebillingRate.Click
        Response.Redirect("ProjectEmployeeRate.aspx?ProjectId=" & Me.ViewState("IDExpr").ToString)
    End Sub

    ''' <summary>
    ''' The due date is recalculated only when both start date and duration are filled in.
    ''' </summary>
    Protected Sub txtStartDate_TextChanged(sender As Object, e As EventArgs)
        If Not (txtDuration.Text = "") Then
            FillEndDate()
        End If
    End Sub

    ''' <summary>
    ''' Sets the due date as start date plus duration minus one day, then pushes it later by one day
    ''' for each Saturday and Sunday counted from the day after the start up to that first end date.
    ''' Any failure, such as unparsable text, is swallowed and leaves the due date unchanged.
    ''' </summary>
    Private Sub FillEndDate()
        Try
            Dim DayCount As Date
            Dim StartDate As Date = txtStartDate.Text
            Dim Duration As Decimal = txtDuration.Text
            Dim holiday As New TTS.Holiday
            Dim holidays As New TTS.Holidays
            Dim SaturdayCount As Integer = 0
            Dim SundayCount As Integer = 0

            ' For example, a Friday start with duration 3 gives a first end on Sunday; the loop
            ' counts one Saturday and one Sunday, so the due date moves 2 days to Tuesday.
            DayCount = StartDate.AddDays(Duration - 1)
            While StartDate < DayCount
                StartDate = StartDate.AddDays(1)
                If StartDate.DayOfWeek = DayOfWeek.Saturday Then
                    SaturdayCount = SaturdayCount + 1
                End If
                If StartDate.DayOfWeek = DayOfWeek.Sunday Then
                    SundayCount = SundayCount + 1
                End If
            End While
            DayCount = DayCount.AddDays(SaturdayCount)
            DayCount = DayCount.AddDays(SundayCount)
            txtDueDate.Text = DayCount
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same trigger as the start-date change: recalculates only when the start date is present.
    ''' </summary>
    Protected Sub txtDuration_TextChanged(sender As Object, e As EventArgs)
        If Not (txtStartDate.Text = "") Then
            FillEndDate()
        End If
    End Sub

    ''' <summary>
    ''' Saves the wizard's new project in the same order as imgSave_Click, then moves to the task
    ''' page with the new ProjectId and the wizard flag; the form is not cleared because the page is
    ''' left.
    ''' </summary>
    Protected Sub btnWizardSave_Click(sender As Object, e As EventArgs)
        GetValuse()
        SaveValues()
        SaveEmployees()
        If objProjectSetup.AutomaticallyIncludeAdministratorInProjectTeam Then
            IncludeAdministratorinProjectTeam()
        End If
        Response.Redirect("Task.aspx?ProjectId=" & objProject.ProjectId.ToString & "&wizard=true")
    End Sub

    ''' <summary>
    ''' Applies the same id-to-button rule as SetValue for the type just chosen, showing at most one
    ''' of the two rate buttons.
    ''' </summary>
    Protected Sub ddBillingRateType_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim strBillingRateTypeId As String = ddBillingRateType.SelectedValue
        If (strBillingRateTypeId = "277647d0-0823-4b9b-a0c7-670fb9d9b1fd") Then
            btnProjectEmployeebillingRate.Visible = True
            btnRoleWisebillingRate.Visible = False
        ElseIf (strBillingRateTypeId = "bbf896c5-ba2d-433b-9954-d3a6bae7eab1") Then
            btnProjectEmployeebillingRate.Visible = False
            btnRoleWisebillingRate.Visible = True
        Else
            btnProjectEmployeebillingRate.Visible = False
            btnRoleWisebillingRate.Visible = False
        End If
    End Sub
End Class
