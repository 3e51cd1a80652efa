' Runs an ASP.NET Web Forms page that lists the projects of the signed-in employee's account in
' the grid Grd and edits one project at a time in the panel upAddIn. Page_Load reads the session
' employee and the account's project setup on every request, then binds the grid and fills every
' lookup list only on the first request. The view-state key IDExpr carries the selected project id
' across postbacks: SetValue fills the form from it, and GetValuse, SaveValues and ClearValue use
' it to choose between the update path and the insert path. Every grid rebind, search and export
' queries the data again through GetProjectDataTable, using the same join list and the completed
' and disabled flags.
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports TTS

Public Class EmployeeProject
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load by the account's stored preferences; here only its page size is read,
    ''' to size the grid on the first request.
    ''' </summary>
    Private GeneralPreferences As New GeneralPreferences
    Private GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' The project being edited in this request. SetValue and imgupdate_Click load it, GetValuse
    ''' overwrites its fields from the form, and SaveValues replaces it with the saved copy so that
    ''' SaveProjectTeam can read the stored ProjectId.
    ''' </summary>
    Private objProject As New TTS.Project
    ''' <summary>
    ''' Set from the account's project setup in every Page_Load before any postback event runs, so
    ''' each project query in the handlers gets the current setting.
    ''' </summary>
    Public ShowCompeted As Boolean = False
    ''' <summary>
    ''' Taken from ShowDisableProjectInReport on every load and passed as the last argument of every
    ''' project query, alongside ShowCompeted.
    ''' </summary>
    Public ShowDisable As Boolean = False
    Dim objProjects As New Projects
    ''' <summary>
    ''' Reloaded on every request. It decides whether project codes are generated, whether grid
    ''' column 5 is shown, and which flags the queries receive.
    ''' </summary>
    Public objProjectSetup As New ProjectSetup
    Public objProjectSetups As New ProjectSetups
    ''' <summary>
    ''' Passed to Utilities.GetStatus when the status radio list is filled; nothing here changes it.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Holds the table from the most recent grid query. DataGrid and both BindGrid overloads
    ''' reassign it, and DataGrid reads its row count to decide whether to show the empty-list
    ''' message.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Columns selected for the on-screen grid. StartDate comes back as text: SQL Server CONVERT
    ''' style 107 gives an abbreviated month, the day and the year, cut to 12 characters, so the
    ''' LIKE search in BindGrid matches that text and not a date value. The alias ProjectStatusName
    ''' is the name the search filter looks for.
    ''' </summary>
    Dim strField() As String = New String() {"tblProject.ProjectId",
                                             "tblProject.ID",
                                             "tblProject.ProjectCode",
                                             "tblProject.ProjectName",
                                             "tblClient.ClientName as ClientName",
                                             "  LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate",
                                             "tblStatus.Name as ProjectStatusName",
                                             "tblClientDepartment.DepartmentName"}

    ''' <summary>
    ''' Column list used by the Word, Excel, PDF and CSV exports. It omits ProjectId and aliases the
    ''' status as ProjectStatus, so the export headers differ from the grid's column names.
    ''' </summary>
    Dim strFieldWithoutId() As String = New String() {"tblProject.ID",
                                             "tblProject.ProjectCode",
                                             "tblProject.ProjectName",
                                             "tblClient.ClientName as ClientName",
                                             "  LEFT(CONVERT(VARCHAR,tblProject.StartDate, 107), 12) as StartDate",
                                             "tblStatus.Name as ProjectStatus",
                                             "tblClientDepartment.DepartmentName"}

    ''' <summary>
    ''' Left joins keep projects that have no client, status or department. Departments are joined
    ''' by the project's own department id, so each project yields one row.
    ''' </summary>
    Dim strJoin() As String = New String() {" LEFT OUTER JOIN tblClient on tblProject.ClientId = tblClient.ClientId",
                                        " LEFT OUTER JOIN tblStatus on tblProject.ProjectStatusId = tblStatus.StatusId",
                                        " LEFT OUTER JOIN tblClientDepartment on tblProject.ClientDepartmentId = tblClientDepartment.ClientDepartmentId"}
    Dim strEmployeeId As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session marker means no signed-in user. Response.Redirect ends the request
        ' here, so nothing below it reads the session employee.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strEmployeeId = Request.QueryString("EmployeeId")
        ' Session("ses_objEmployee") is late-bound, so AccountId and EmployeeId are resolved at
        ' run time. This setup lookup runs on postbacks too, which keeps the flags current for the
        ' event handlers that follow Load.
        objProjectSetup = objProjectSetups.GetById(Session("ses_objEmployee").AccountId.ToString())
        If objProjectSetup.ShowCompletedProjectInProjectList Then ShowCompeted = True
        If objProjectSetup.ShowDisableProjectInReport Then ShowDisable = True
        If objProjectSetup.AutoGenerateProjectCode Then txtProjectCode.Enabled = False

        ' Runs on every request so the header and form-title user controls get their text on
        ' postbacks as well.
        LoadTag()

        ' Registered on every request, including partial postbacks, so setupResponsiveTables()
        ' runs in the browser again after each grid refresh.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Only the first request binds the grid and fills the lists. On later postbacks the
        ' controls keep their items and selections through view state, and the handlers rebind
        ' only what they change.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize().Size
            Dim ucNavigation As UserControl
            Dim tagNavigation As NavigationTag

            ucNavigation = Page.FindControl("tagNavigation")
            tagNavigation = ucNavigation
            tagNavigation.AddLink("My Project", "EmployeeProject.aspx")

            Dim ucMenu As UserControl
            Dim tagMenu As MenuTag
            ucMenu = Page.FindControl("tagMenu")
            tagMenu = ucMenu
            tagMenu.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            tagMenu.strMenuItem = "My Project"
            ' The grid is bound before the lists. ClientDropDown must run before
            ' ClientContactDropDown and ClientDepartmentDropDown because both read
            ' ddClient.SelectedItem; with no explicit selection a DropDownList reports its first
            ' item.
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
        End If
        ' Hidden at each load; txtID_TextChanged runs after Load and can show it again, so the
        ' duplicate-number notice reflects only the current postback.
        LabID.Visible = False
    End Sub

    ''' <summary>
    ''' Finds each layout user control by id and casts it to its type. A missing control leaves a
    ''' null reference and the cast member access fails. The page's privileges are set first, then
    ''' the header texts.
    ''' </summary>
    Private Sub LoadTag()
        Dim ucStart As UserControl
        Dim tagStart As StartTags
        ucStart = Page.FindControl("tagStartTags")
        tagStart = ucStart

        tagStart.SetFilePrivileges()

        Dim uc As UserControl
        Dim tag As HeaderTag
        uc = Page.FindControl("tagHeader")
        tag = uc
        tag.strHeader = "My Projects"

        Dim tagform As UserControl
        Dim formtag As FormTagA
        tagform = Page.FindControl("tagFormA")
        formtag = tagform
        formtag.strHeader = "My Project"

        Dim tagformGrid As UserControl
        Dim formtagGrid As FormTagC
        tagformGrid = Page.FindControl("tagFormC")
        formtagGrid = tagformGrid
        formtagGrid.strHeader = "My Projects"

    End Sub

    ''' <summary>
    ''' Fills the status radio list from Utilities.GetStatus. SelectedIndex 0 is set before DataBind
    ''' so that the first status is selected after binding. ClearValue later selects index 1
    ''' instead.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim aryList As ArrayList = New ArrayList

        Try
            aryList = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")

        Catch ex As Exception
            Session("ses_objException") = ex
            ' Response.Redirect ends the request, so the binding below does not run after a
            ' failure. The same pattern follows every catch on this page.
            Response.Redirect("ErrorPage.aspx")

        End Try
        radStatus.DataSource = aryList
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Selects the radio item whose value equals the given status id. It stops at the first match,
    ''' and when nothing matches the previous selection stays.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intLooper As Integer = 0

        For intLooper = 0 To (radStatus.Items.Count - 1) Step 1
            If strStatusId = radStatus.Items(intLooper).Value Then
                radStatus.SelectedIndex = intLooper
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Loads project types for the account. The fifth argument depends on IDExpr: when no project
    ''' is selected it is a fixed id literal, and while a project is being edited it is an empty
    ''' string, so the insert form and the edit form query the list differently. The 1900 dates fill
    ''' date parameters that this call leaves unused.
    ''' </summary>
    Private Sub ProjectTypeDropDown()
        Dim objProjectType As New TTS.ProjectType
        Dim objProjectTypes As New ProjectTypes
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objProjectTypes.GetProjectTypes(True, "", 0, "",
                                                        IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                        Session("ses_objEmployee").AccountId.ToString,
                                                        "", ""
            )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectType.DataSource = aryList
        ddProjectType.DataValueField = "ProjectTypeId"
        ddProjectType.DataTextField = "Name"
        ddProjectType.DataBind()
    End Sub

    ''' <summary>
    ''' ProjectId compared with Nothing means compared with Guid.Empty, so the search is skipped
    ''' until a project has been loaded. It picks the first item whose value matches the project's
    ''' stored id; when none matches the selection is unchanged.
    ''' </summary>
    Private Sub SetProjectTypeDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddProjectType.Items.Count - 1 Step 1
                If objProject.ProjectTypeId.ToString = ddProjectType.Items(intCount).Value Then
                    ddProjectType.SelectedIndex = intCount
                    ddProjectType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the project-type list, scoped to the account and switching its id argument
    ''' on IDExpr. The selected client then drives the contact and department lists.
    ''' </summary>
    Private Sub ClientDropDown()
        Dim objClient As New TTS.Client
        Dim objClients As New Clients
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objClients.GetClients(True, "", 0, "", "", "", "", "", "",
                                                "", "", "", "", "", "", 0, "", "",
                                                IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                Session("ses_objEmployee").AccountId.ToString,
                                                "", "", "", ""
            )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddClient.DataSource = aryList
        ddClient.DataValueField = "ClientId"
        ddClient.DataTextField = "ClientName"
        ddClient.DataBind()
    End Sub

    ''' <summary>
    ''' SetValue calls this before ClientContactDropDown and ClientDepartmentDropDown, so those two
    ''' lists are loaded for the project's own client and not for the first client in the list.
    ''' </summary>
    Private Sub SetClientDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddClient.Items.Count - 1 Step 1
                If objProject.ClientId.ToString = ddClient.Items(intCount).Value Then
                    ddClient.SelectedIndex = intCount
                    ddClient.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads contacts of the currently selected client. With no clients the empty ArrayList is
    ''' bound, which clears the contact list, and DropDownValue then returns Guid.Empty for it.
    ''' </summary>
    Private Sub ClientContactDropDown()
        Dim objClientContact As New TTS.ClientContact
        Dim objClientContacts As New ClientContacts
        Dim aryList As ArrayList = New ArrayList
        Try
            If ddClient.Items.Count > 0 Then
                aryList = objClientContacts.GetClientContacts(True, "", 0, "", "", "", "", "", "", "", "", "",
                                                                "", "", "", "", "", ddClient.SelectedItem.Value,
                                                                IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                                #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                                Session("ses_objEmployee").AccountId.ToString,
                                                                "", "", "", "", ""
                )
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddClientContact.DataSource = aryList
        ddClientContact.DataValueField = "ClientContactId"
        ddClientContact.DataTextField = "FullName"
        ddClientContact.DataBind()
    End Sub

    ''' <summary>
    ''' Has to run after ClientContactDropDown has loaded the contacts of the project's client.
    ''' Otherwise the stored contact id is not in the list and nothing gets selected.
    ''' </summary>
    Private Sub SetClientContactDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddClientContact.Items.Count - 1 Step 1
                If objProject.ClientContactId.ToString = ddClientContact.Items(intCount).Value Then
                    ddClientContact.SelectedIndex = intCount
                    ddClientContact.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the selected client's departments. With no clients the list ends up empty, in the same
    ''' way as the contact list.
    ''' </summary>
    Private Sub ClientDepartmentDropDown()
        Dim objClientDepartment As New TTS.ClientDepartment
        Dim objClientDepartments As New ClientDepartments
        Dim aryList As ArrayList = New ArrayList
        Try
            If ddClient.Items.Count > 0 Then
                aryList = objClientDepartments.GetClientDepartments(True, "", 0, "", "", "",
                                                                    ddClient.SelectedItem.Value,
                                                                    IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                                    #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                                    Session("ses_objEmployee").AccountId.ToString,
                                                                    "", "", ""
                )
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddClientDepartment.DataSource = aryList
        ddClientDepartment.DataValueField = "ClientDepartmentId"
        ddClientDepartment.DataTextField = "DepartmentName"
        ddClientDepartment.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the project's department; it relies on ClientDepartmentDropDown having been run for
    ''' the project's client.
    ''' </summary>
    Private Sub SetClientDepartmentDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddClientDepartment.Items.Count - 1 Step 1
                If objProject.ClientDepartmentId.ToString = ddClientDepartment.Items(intCount).Value Then
                    ddClientDepartment.SelectedIndex = intCount
                    ddClientDepartment.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Finds the highest numeric tail among the account's existing codes and adds one. Each code
    ''' loses the text up to its first hyphen twice: "PRJ-Y-17" becomes "Y-17" and then "17";
    ''' "PRJ-17" becomes "17", and the second cut finds no hyphen and keeps it. Tails that do not
    ''' parse, such as "B-17" from a code with three hyphens, are ignored. With no parseable codes
    ''' the result is 1.
    ''' </summary>
    Private Sub GenerateProjectCode()
        Dim aryProjectCode As ArrayList
        Dim strYear As String = "", strPrefix As String = "", strVal As String = ""
        Dim intCode As Integer = 0
        aryProjectCode = objProjects.GetAllProjectCode(Session("ses_objEmployee").AccountId.ToString)
        ' The loop variable is a new local that shadows the field, so the project being edited is
        ' not touched.
        For Each objProject As TTS.Project In aryProjectCode
            strVal = objProject.ProjectCode
            strVal = strVal.Substring(strVal.IndexOf("-") + 1)
            strVal = strVal.Substring(strVal.IndexOf("-") + 1)
            Dim intVal As Integer
            If Integer.TryParse(strVal, intVal) AndAlso intVal > intCode Then
                intCode = intVal
            End If
        Next

        intCode += 1
        ' The year comes from the server clock and not from the employee's time zone used
        ' elsewhere. With prefix "PRJ", the year option on and a highest tail of 17, the box gets
        ' the prefix, the year and 18, joined by hyphens; an empty prefix or year is left out
        ' together with its hyphen.
        If objProjectSetup.IncludeCurrentYearInProjectCode Then strYear = DateTime.Now.Year.ToString
        If Not objProjectSetup.ProjectCodePrefix = "" Then strPrefix = objProjectSetup.ProjectCodePrefix
        txtProjectCode.Text = IIf(Not strPrefix = "", strPrefix + "-", "") + IIf(Not strYear = "", strYear + "-", "") + intCode.ToString
    End Sub
    ''' <summary>
    ''' Loads the project status choices, filtered by a fixed id literal passed as the fourth
    ''' argument.
    ''' </summary>
    Private Sub ProjectStatusDropDown()
        Dim objStatus As New TTS.Status
        Dim objStatuss As New Statuss
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objStatuss.GetStatuss(True, "", "", "ad704304-b4be-4d04-a351-2bf0da6c57c7", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectStatus.DataSource = aryList
        ddProjectStatus.DataValueField = "StatusId"
        ddProjectStatus.DataTextField = "Name"
        ddProjectStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the project's stored ProjectStatusId. This is separate from the record status shown
    ''' in radStatus, which SetValuesStatus sets.
    ''' </summary>
    Private Sub SetProjectStatusDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddProjectStatus.Items.Count - 1 Step 1
                If objProject.ProjectStatusId.ToString = ddProjectStatus.Items(intCount).Value Then
                    ddProjectStatus.SelectedIndex = intCount
                    ddProjectStatus.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the account's employees as team-lead choices, with the same IDExpr-dependent id
    ''' argument as the other lists.
    ''' </summary>
    Private Sub TeamLeadDropDown()
        Dim objEmployee As New Employee
        Dim objEmployees As New Employees
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "",
                                                    IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                    #1/1/1900#, "", "", "", "", "", "",
                                                    Session("ses_objEmployee").AccountId.ToString,
                                                    0, "", "", "", "", "", "", "", "", "", "",
                                                    "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#,
                                                    "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "",
                                                    "", "", "", "", "", "", "", "", "", "", "", "",
                                                    "", "", "", ""
                )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTeamLead.DataSource = aryList
        ddTeamLead.DataValueField = "EmployeeId"
        ddTeamLead.DataTextField = "FullName"
        ddTeamLead.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored team lead, matching on the EmployeeId value.
    ''' </summary>
    Private Sub SetTeamLeadDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddTeamLead.Items.Count - 1 Step 1
                If objProject.TeamLeadId.ToString = ddTeamLead.Items(intCount).Value Then
                    ddTeamLead.SelectedIndex = intCount
                    ddTeamLead.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs the same employee query as TeamLeadDropDown, so both lists hold the same people.
    ''' </summary>
    Private Sub ProjectManagerDropDown()
        Dim objEmployee As New Employee
        Dim objEmployees As New Employees
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "",
                                                    IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                    #1/1/1900#, "", "", "", "", "", "",
                                                    Session("ses_objEmployee").AccountId.ToString,
                                                    0, "", "", "", "", "", "", "", "", "", "",
                                                    "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#,
                                                    "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "",
                                                    "", "", "", "", "", "", "", "", "", "", "", "",
                                                    "", "", "", ""
                )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectManager.DataSource = aryList
        ddProjectManager.DataValueField = "EmployeeId"
        ddProjectManager.DataTextField = "FullName"
        ddProjectManager.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored project manager from the employee list.
    ''' </summary>
    Private Sub SetProjectManagerDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddProjectManager.Items.Count - 1 Step 1
                If objProject.ProjectManagerId.ToString = ddProjectManager.Items(intCount).Value Then
                    ddProjectManager.SelectedIndex = intCount
                    ddProjectManager.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads approval types for timesheets.
    ''' </summary>
    Private Sub TimesheetApprovalTypeDropDown()
        Dim objApproval As New TTS.Approval
        Dim objApprovals As New Approvals
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objApprovals.GetApprovals(True, "", False, "",
                                                IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                Session("ses_objEmployee").AccountId.ToString,
                                                "", ""
            )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTimesheetApprovalType.DataSource = aryList
        ddTimesheetApprovalType.DataValueField = "ApprovalId"
        ddTimesheetApprovalType.DataTextField = "Name"
        ddTimesheetApprovalType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored timesheet approval type.
    ''' </summary>
    Private Sub SetTimesheetApprovalTypeDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddTimesheetApprovalType.Items.Count - 1 Step 1
                If objProject.TimesheetApprovalTypeId.ToString = ddTimesheetApprovalType.Items(intCount).Value Then
                    ddTimesheetApprovalType.SelectedIndex = intCount
                    ddTimesheetApprovalType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs the same approval query as the timesheet list; the two lists differ only in which
    ''' project field they feed.
    ''' </summary>
    Private Sub ExpenseApprovalTypeDropDown()
        Dim objApproval As New TTS.Approval
        Dim objApprovals As New Approvals
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objApprovals.GetApprovals(True, "", False, "",
                                                    IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""),
                                                    #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                    Session("ses_objEmployee").AccountId.ToString,
                                                    "", ""
                )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddExpenseApprovalType.DataSource = aryList
        ddExpenseApprovalType.DataValueField = "ApprovalId"
        ddExpenseApprovalType.DataTextField = "Name"
        ddExpenseApprovalType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored expense approval type.
    ''' </summary>
    Private Sub SetExpenseApprovalTypeDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddExpenseApprovalType.Items.Count - 1 Step 1
                If objProject.ExpenseApprovalTypeId.ToString = ddExpenseApprovalType.Items(intCount).Value Then
                    ddExpenseApprovalType.SelectedIndex = intCount
                    ddExpenseApprovalType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Billing types are not scoped to the account or to IDExpr; both filter arguments are empty.
    ''' </summary>
    Private Sub ProjectBillingTypeDropDown()
        Dim objProjectBillingType As New ProjectBillingType
        Dim objProjectBillingTypes As New ProjectBillingTypes
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objProjectBillingTypes.GetProjectBillingTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddProjectBillingType.DataSource = aryList
        ddProjectBillingType.DataValueField = "ProjectBillingTypeId"
        ddProjectBillingType.DataTextField = "Name"
        ddProjectBillingType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored billing type.
    ''' </summary>
    Private Sub SetProjectBillingTypeDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddProjectBillingType.Items.Count - 1 Step 1
                If objProject.ProjectBillingTypeId.ToString = ddProjectBillingType.Items(intCount).Value Then
                    ddProjectBillingType.SelectedIndex = intCount
                    ddProjectBillingType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Billing rate types are loaded without account scoping, like billing types.
    ''' </summary>
    Private Sub BillingRateTypeDropDown()
        Dim objBillingRateType As New BillingRateType
        Dim objBillingRateTypes As New BillingRateTypes
        Dim aryList As ArrayList = New ArrayList
        Try
            aryList = objBillingRateTypes.GetBillingRateTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddBillingRateType.DataSource = aryList
        ddBillingRateType.DataValueField = "BillingRateTypeId"
        ddBillingRateType.DataTextField = "Name"
        ddBillingRateType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the stored billing rate type.
    ''' </summary>
    Private Sub SetBillingRateTypeDropdown()

        If Not objProject.ProjectId = Nothing Then
            For intCount As Integer = 0 To ddBillingRateType.Items.Count - 1 Step 1
                If objProject.BillingRateTypeId.ToString = ddBillingRateType.Items(intCount).Value Then
                    ddBillingRateType.SelectedIndex = intCount
                    ddBillingRateType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Queries the account's projects for the signed-in employee with the completed and disabled
    ''' flags, then binds the table directly, without sort or search. Column indexes refer to the
    ''' grid's declared column order.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "",
                                                        "", "", "", "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0,
                                                        False, 0, "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                        Session("ses_objEmployee").AccountId.ToString,
                                                        "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                                        strField, strJoin, Session("ses_objEmployee").EmployeeId.ToString,
                                                        ShowCompeted, ShowDisable
            )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' Column 5 is hidden when the setup turns client departments off. Every rebind on this
        ' page repeats this check and CheckForRole after binding.
        If objProjectSetup.ShowClientDepartmentInProject = False Then
            Grd.Columns(5).Visible = False
        End If
        CheckForRole()
        ' An empty result shows the no-records message; otherwise the message is hidden again.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No My Project found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Paging always rebinds without the search filter, so the search box is cleared to match. Any
    ''' open edit is also reset.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        If objProjectSetup.ShowClientDepartmentInProject = False Then
            Grd.Columns(5).Visible = False
        End If
        CheckForRole()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' SetValue runs before IDExpr is updated, so the list queries inside it see the IDExpr of
        ' the previous selection, or Nothing after a clear. The grid's data key must be an id that
        ' objProjects.GetById accepts.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column flips the direction, and a new column starts ascending. Clicking
    ''' ProjectName gives "ProjectName ASC", clicking it again gives "ProjectName DESC", and then
    ''' clicking ProjectCode gives "ProjectCode ASC". Direction strings keep their leading space so
    ''' they can be appended directly to the column name.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If ViewState("sortExpr") = e.SortExpression Then
            If Not ViewState("sortExprType") Is Nothing Then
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

        ' BindGrid reads the sort just stored in view state. The search is dropped here as well,
        ' so the search box is cleared after the bind.
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        If objProjectSetup.ShowClientDepartmentInProject = False Then
            Grd.Columns(5).Visible = False
        End If
        CheckForRole()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Queries the table again on each call and wraps it in a DataView sorted by the stored
    ''' expression and direction; without a stored sort the table's default view is returned.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim objDataView As New DataView
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "",
                                                        "", "", "", "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0,
                                                        False, 0, "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                        Session("ses_objEmployee").AccountId.ToString,
                                                        "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                                        strField, strJoin, Session("ses_objEmployee").EmployeeId.ToString,
                                                        ShowCompeted, ShowDisable
            )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not ViewState("sortExpr") Is Nothing Then
            objDataView = New DataView
            objDataView.Table = dt
            objDataView.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            objDataView = dt.DefaultView
        End If

        Return objDataView
    End Function

    ''' <summary>
    ''' Builds a search view over a fresh query and ignores any stored sort. Text columns are
    ''' matched with LIKE, and ID is matched exactly against the digits taken from the input.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim objDataView As New DataView
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "",
                                                            "", "", "", "", "", "",
                                                            #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0,
                                                            False, 0, "", "", "",
                                                            #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                            Session("ses_objEmployee").AccountId.ToString,
                                                            "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                                            strField, strJoin, Session("ses_objEmployee").EmployeeId.ToString,
                                                            ShowCompeted, ShowDisable
            )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        objDataView = New DataView
        objDataView.Table = dt
        objDataView.Sort = String.Empty

        Dim strSearchID As String = strSearch
        Dim objReg As New System.Text.RegularExpressions.Regex("[^0-9]")

        ' Every non-digit is removed: "PRJ-12a3" leaves "123". Input with no digits, or more
        ' digits than fit an Integer, fails TryParse, which leaves 0, and the filter then tests ID
        ' in (0).
        strSearchID = objReg.Replace(strSearchID, "")
        Dim intSearchID As Integer
        Integer.TryParse(strSearchID, intSearchID)
        ' Brackets, asterisks and percent signs are wrapped in brackets so that DataView LIKE
        ' treats them literally, and single quotes are doubled for the filter's string literals:
        ' "50%" becomes "50[%]" and "O'Neil" becomes "O''Neil". DepartmentName is not searched.
        Dim strFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]*%]", "[$0]").Replace("'", "''")
        objDataView.RowFilter = "ProjectCode LIKE '%" + strFilter + "%' Or " +
                                "ProjectName LIKE '%" + strFilter + "%' Or " +
                                "ClientName LIKE '%" + strFilter + "%' Or " +
                                "StartDate LIKE '%" + strFilter + "%' Or " +
                                "ProjectStatusName LIKE '%" + strFilter + "%' Or " +
                                "ID in (" & intSearchID & ")"

        Return objDataView
    End Function

    ''' <summary>
    ''' Returns the form to insert mode. All inputs are emptied, the second status item is selected,
    ''' the grid selection and IDExpr are cleared, and the save buttons replace the update and
    ''' delete buttons. With the client selection cleared, the DropDownList reports its first
    ''' client, whose default billing rate UpdateDefaultValue then copies in.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        ddProjectType.SelectedIndex = -1
        ddClient.SelectedIndex = -1
        ddClientContact.SelectedIndex = -1
        ddClientDepartment.SelectedIndex = -1
        txtProjectCode.Text = ""
        txtProjectName.Text = ""
        txtProjectDescription.Text = ""
        txtStartDate.Text = ""
        txtDueDate.Text = ""
        ddProjectStatus.SelectedIndex = -1
        ddTeamLead.SelectedIndex = -1
        ddProjectManager.SelectedIndex = -1
        ddTimesheetApprovalType.SelectedIndex = -1
        ddExpenseApprovalType.SelectedIndex = -1
        txtDuration.Text = ""
        chkCompleted.Checked = False
        txtDefaultBillingRate.Text = ""
        ddProjectBillingType.SelectedIndex = -1
        ddBillingRateType.SelectedIndex = -1
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

        UpdateDefaultValue()
    End Sub

    ''' <summary>
    ''' Loads the project, reloads every list, then selects each stored value. The client is
    ''' selected both before and after the reload: the first time, so that contacts and departments
    ''' are queried for the project's client, and the second time, because ClientDropDown has just
    ''' rebound the client list.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProject = objProjects.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ProjectTypeDropDown()
        ClientDropDown()
        SetClientDropdown()
        ClientContactDropDown()
        ClientDepartmentDropDown()
        ProjectStatusDropDown()
        TeamLeadDropDown()
        ProjectManagerDropDown()
        TimesheetApprovalTypeDropDown()
        ExpenseApprovalTypeDropDown()
        ProjectBillingTypeDropDown()
        BillingRateTypeDropDown()

        ' Zero numbers, minimum dates and zero amounts are shown as empty boxes, and GetValuse
        ' turns empty boxes back into those values.
        txtID.Text = IIf(objProject.ID = 0, "", objProject.ID)
        SetProjectTypeDropdown()
        SetClientDropdown()
        SetClientContactDropdown()
        SetClientDepartmentDropdown()
        txtProjectCode.Text = objProject.ProjectCode.ToString
        txtProjectName.Text = objProject.ProjectName.ToString
        txtProjectDescription.Text = objProject.ProjectDescription.ToString
        txtStartDate.Text = IIf(objProject.StartDate = DateTime.MinValue, "", objProject.StartDate.ToShortDateString)
        txtDueDate.Text = IIf(objProject.DueDate = DateTime.MinValue, "", objProject.DueDate.ToShortDateString)
        SetProjectStatusDropdown()
        SetTeamLeadDropdown()
        SetProjectManagerDropdown()
        SetTimesheetApprovalTypeDropdown()
        SetExpenseApprovalTypeDropdown()
        txtDuration.Text = IIf(objProject.Duration = 0, "", objProject.Duration)
        chkCompleted.Checked = objProject.Completed
        txtDefaultBillingRate.Text = IIf(objProject.DefaultBillingRate = 0, "", objProject.DefaultBillingRate)
        SetProjectBillingTypeDropdown()
        SetBillingRateTypeDropdown()
        SetValuesStatus(objProject.StatusId.ToString)
        ' Switches to edit mode: update and delete are offered, and the insert buttons are hidden.
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The project name is encoded for a JavaScript string, so quotes or backslashes in it
        ' cannot break the confirm dialog.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Project named " + HttpUtility.JavaScriptStringEncode(objProject.ProjectName) + " ?')"
    End Sub

    ''' <summary>
    ''' Any non-empty text, even spaces only, goes through the filtered BindGrid. The search text
    ''' stays in the box, but ClearValue leaves edit mode.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        If objProjectSetup.ShowClientDepartmentInProject = False Then
            Grd.Columns(5).Visible = False
        End If
        CheckForRole()
        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Reloads the stored project first, so fields that are not on the form keep their saved
    ''' values, then copies the form over it and saves. Without a selected project the click does
    ''' nothing.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objProject = objProjects.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' ClearValue runs first so IDExpr is Nothing and the later save takes the insert path. The
    ''' suggested number is the account's IDCheck result plus one; the user may change it, and
    ''' txtID_TextChanged reports a number that is already taken.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ClearValue()
        Dim intNewId As Integer = objProjects.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = intNewId.ToString
        If objProjectSetup.AutoGenerateProjectCode Then
            GenerateProjectCode()
        End If
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Deleting is done by setting the project's status to a fixed id literal through SetStatusGUID
    ''' and saving the returned object; no form values are read.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objProject = objProjects.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Reached only in insert mode, because ClearValue shows this button and SetValue hides it.
    ''' SaveProjectTeam must follow SaveValues, because it reads the ProjectId of the object that
    ''' Save returned.
    ''' </summary>
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        SaveProjectTeam()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Saves like imgSave_Click but keeps the panel open and prepares the next number and, when
    ''' enabled, the next generated code for another entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        SaveProjectTeam()
        ClearValue()
        Dim intNewId As Integer = objProjects.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = intNewId.ToString
        If objProjectSetup.AutoGenerateProjectCode Then
            GenerateProjectCode()
        End If
        DataGrid()
    End Sub

    ''' <summary>
    ''' With IDExpr set this is an update. If the radio status differs from the stored one,
    ''' objProject is replaced by the object SetStatusGUID returns, and every form field is then
    ''' copied over it. Without IDExpr it is an insert, and status, creator and creation time are
    ''' filled. Times are converted to the employee's time zone; an unknown zone id makes
    ''' FindSystemTimeZoneById throw.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If Not ViewState("IDExpr") Is Nothing Then
            objProject.ProjectId = New Guid(ViewState("IDExpr").ToString)
            If Not objProject.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objProject = objProjects.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)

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
        ' IIf returns an Object, and the text is converted when assigned. A non-numeric ID, date,
        ' duration or rate therefore throws at that point, and dates are parsed with the request's
        ' culture.
        objProject.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objProject.ProjectTypeId = DropDownValue(ddProjectType)
        objProject.ClientId = DropDownValue(ddClient)
        objProject.ClientContactId = DropDownValue(ddClientContact)
        objProject.ClientDepartmentId = DropDownValue(ddClientDepartment)
        objProject.ProjectCode = txtProjectCode.Text.ToString
        objProject.ProjectName = txtProjectName.Text.ToString
        objProject.ProjectDescription = txtProjectDescription.Text.ToString
        objProject.StartDate = IIf(txtStartDate.Text = "", DateTime.MinValue, txtStartDate.Text)
        objProject.DueDate = IIf(txtDueDate.Text = "", DateTime.MinValue, txtDueDate.Text)
        objProject.ProjectStatusId = DropDownValue(ddProjectStatus)
        objProject.TeamLeadId = DropDownValue(ddTeamLead)
        objProject.ProjectManagerId = DropDownValue(ddProjectManager)
        objProject.TimesheetApprovalTypeId = DropDownValue(ddTimesheetApprovalType)
        objProject.ExpenseApprovalTypeId = DropDownValue(ddExpenseApprovalType)
        objProject.Duration = IIf(txtDuration.Text = "", 0, txtDuration.Text)
        objProject.Completed = chkCompleted.Checked
        objProject.DefaultBillingRate = IIf(txtDefaultBillingRate.Text = "", 0, txtDefaultBillingRate.Text)
        objProject.ProjectBillingTypeId = DropDownValue(ddProjectBillingType)
        objProject.BillingRateTypeId = DropDownValue(ddBillingRateType)

    End Sub

    ''' <summary>
    ''' Only TSException is sent to the error page; any other exception from Save propagates. The
    ''' returned project replaces objProject, so later steps see the stored ProjectId.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objProject = objProjects.Save(objProject, True, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the signed-in employee to the just-saved project's team, using the status chosen in the
    ''' radio list and the employee's local time for the status and creation stamps.
    ''' </summary>
    Private Sub SaveProjectTeam()
        Dim objProjectTeam As New ProjectTeam
        Dim objProjectTeams As New ProjectTeams

        objProjectTeam.StatusId = New Guid(radStatus.SelectedItem.Value)
        objProjectTeam.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objProjectTeam.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        objProjectTeam.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objProjectTeam.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objProjectTeam.EmployeeId = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        objProjectTeam.ProjectId = objProject.ProjectId


        Try
            objProjectTeams.Save(objProjectTeam, True, True)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected item's value as a Guid. An empty list leaves the function without a
    ''' Return, so it yields Nothing, which is Guid.Empty. A value that is not a Guid throws.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function
    ''' <summary>
    ''' For employees holding the role named by the fixed id literal, grid columns 7, 8, 10, 11 and
    ''' 12 are hidden. The indexes follow the grid's declared column order, so reordering the
    ''' columns changes what gets hidden.
    ''' </summary>
    Sub CheckForRole()
        If (Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f")) Then
            Grd.Columns(7).Visible = False
            Grd.Columns(8).Visible = False
            Grd.Columns(11).Visible = False
            Grd.Columns(10).Visible = False
            Grd.Columns(12).Visible = False
        End If
    End Sub

    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dataGrid1 As New DataGrid
                Try
                    dataGrid1.DataSource = objProjects.GetProjectDataTable(True, "", 0, "",
                                                        "", "", "", "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0,
                                                        False, 0, "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                        Session("ses_objEmployee").AccountId.ToString,
                                                        "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                                        strFieldWithoutId, strJoin, Session("ses_objEmployee").EmployeeId.ToString,
                                                        ShowCompeted, ShowDisable
                )
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dataGrid1.DataBind()
                dataGrid1.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sends the same HTML rendering with an Excel content type and a .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dataGrid1 As New DataGrid
                Try
                    dataGrid1.DataSource = objProjects.GetProjectDataTable(True, "", 0, "",
                                                        "", "", "", "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0,
                                                        False, 0, "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                        Session("ses_objEmployee").AccountId.ToString,
                                                        "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                                        strFieldWithoutId, strJoin, Session("ses_objEmployee").EmployeeId.ToString,
                                                        ShowCompeted, ShowDisable)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dataGrid1.DataBind()
                dataGrid1.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the grid to HTML, then HTMLWorker parses it into an A4 PDF with 10-point left, right
    ''' and top margins and no bottom margin. The writer has to be attached to the output stream
    ''' before Open, and Close finishes the document before Response.End.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dataGrid1 As New DataGrid
                Try
                    dataGrid1.DataSource = objProjects.GetProjectDataTable(True, "", 0, "",
                                                        "", "", "", "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0,
                                                        False, 0, "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                        Session("ses_objEmployee").AccountId.ToString,
                                                        "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                                        strFieldWithoutId, strJoin, Session("ses_objEmployee").EmployeeId.ToString,
                                                        ShowCompeted, ShowDisable)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dataGrid1.DataBind()
                dataGrid1.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes the header row as unquoted column names each followed by a comma, then one line per
    ''' row with every value quoted and inner quotes doubled: He said "hi" becomes "He said ""hi""",
    ''' ending with a trailing comma. Lines end with CR LF. The local dt shadows the field.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New DataTable
        Dim sb As New Text.StringBuilder
        Try
            dt = objProjects.GetProjectDataTable(True, "", 0, "",
                                                        "", "", "", "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0,
                                                        False, 0, "", "", "",
                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                        Session("ses_objEmployee").AccountId.ToString,
                                                        "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                                                        strFieldWithoutId, strJoin, Session("ses_objEmployee").EmployeeId.ToString,
                                                        ShowCompeted, ShowDisable
           )
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For intLoop As Integer = 0 To dt.Columns.Count - 1 Step 1
            sb.Append(dt.Columns(intLoop).ColumnName + ",")
        Next
        sb.Append(vbCr & vbLf)

        For intRowLoop As Integer = 0 To dt.Rows.Count - 1 Step 1
            For intColLoop As Integer = 0 To dt.Columns.Count - 1 Step 1
                sb.Append("""" + dt.Rows(intRowLoop)(intColLoop).ToString.Replace("""", """""") + """,")
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' A new client invalidates the contact and department choices, so both lists are reloaded, and
    ''' the billing rate is reset to the new client's default.
    ''' </summary>
    Private Sub ddClient_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddClient.SelectedIndexChanged
        ClientContactDropDown()
        ClientDepartmentDropDown()
        UpdateDefaultValue()
    End Sub

    ''' <summary>
    ''' Both calls on this page use the default True, so whenever clients exist the billing-rate box
    ''' is overwritten with the selected client's DefaultBillingRate, replacing anything the user
    ''' typed.
    ''' </summary>
    Private Sub UpdateDefaultValue(Optional ByVal IsNew As Boolean = True)
        If IsNew AndAlso ddClient.Items.Count > 0 Then
            Dim objClient As New TTS.Client
            Dim objClients As New Clients

            objClient = objClients.GetById(ddClient.SelectedItem.Value)
            txtDefaultBillingRate.Text = objClient.DefaultBillingRate
        End If
    End Sub
    Protected Sub txtID_TextChanged(sender As Object, e As EventArgs)
        ' This overload takes the typed number and returns whether it is already used in the
        ' account. A non-numeric entry is not checked.
        Dim intID As Integer
        ' Uses the two-argument IDCheck. A number already used in the account shows LabID, and any
        ' other result hides it.
        If Integer.TryParse(txtID.Text.ToString, intID) AndAlso objProjects.IDCheck(intID, Session("ses_objEmployee").AccountId.ToString) Then
            LabID.Visible = True
        Else
            LabID.Visible = False
        End If
    End Sub
End Class
