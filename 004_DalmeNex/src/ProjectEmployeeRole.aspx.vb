Imports System.Math
Public Class ProjectEmployeeRole
    Inherits System.Web.UI.Page
    Dim objProjectRoleRate As New TTS.ProjectRoleRate
    Dim objProjectRoleRates As New TTS.ProjectRoleRates
    ''' <summary>
    ''' objProject is loaded in Page_Load and read by LoadTag for the header text, so the project
    ''' must be fetched before LoadTag runs.
    ''' </summary>
    Dim objProject As New TTS.Project
    Dim objProjects As New TTS.Projects
    ''' <summary>
    ''' Both ids are read from the query string on every request, postbacks included, so the update
    ''' and back handlers can build links and fill ProjectId on the records they save.
    ''' </summary>
    Dim strProjectId As String = ""
    Dim strProjectRoleRateId As String = ""

    ''' <summary>
    ''' Holds the record being saved: btnUpdate_Click fills it for each grid row and SaveValues
    ''' writes it, so the two must run in that order for each row before the next row replaces it.
    ''' </summary>
    Dim objProjectRoleEmployee As New TTS.ProjectRoleEmployee
    Dim objProjectRoleEmployees As New TTS.ProjectRoleEmployees
    ''' <summary>
    ''' Checks run in a fixed order: an existing session, a ProjectId, a loadable project, a project
    ''' owned by the signed-in employee's account, and finally a ProjectRoleRateId; Response.End
    ''' stops the request at the first check that fails.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsNothing(Session("ses_object_type")) Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strProjectId = Request.QueryString("ProjectId")
        If strProjectId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' A failed project load stores the exception in session and sends the user to the error
        ' page.
        Try
            objProject = objProjects.GetById(strProjectId)
        Catch ex As Exception
            'trap any error
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Compares the project's account with the account of the employee in session, so a project
        ' from another account is refused even with a valid id.
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        strProjectRoleRateId = Request.QueryString("ProjectRoleRateId")
        If strProjectRoleRateId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' LoadTag and the script registration run on every request, so file privileges, the header
        ' text and the responsive table setup are applied again after each postback.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Navigation, menu and grid are built on first load only; rebinding the grid on a postback
        ' would replace the user's dropdown and checkbox choices before btnUpdate_Click reads
        ' them.
        If Not IsPostBack Then
            'Tag Header Navigation
            Dim objTagNavigation As UserControl = Page.FindControl("tagNavigation")
            Dim navU As NavigationTag = objTagNavigation
            With navU
                .AddLink("Project", "Project.aspx")
                ' The breadcrumb links carry the same ProjectId and ProjectRoleRateId, so
                ' returning to this page keeps the same project and rate.
                .AddLink("Project Role Rates", "ProjectRoleRate.aspx?projectId=" & strProjectId)
                .AddLink("Project Employee Role Rates", "ProjectEmployeeRole.aspx?ProjectId=" & strProjectId & "&ProjectRoleRateId=" & strProjectRoleRateId)
            End With
            Dim objTagMenu As UserControl = Page.FindControl("tagMenu")
            Dim tagMenu As MenuTag = objTagMenu
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Project"
            DataGrid()
        End If
        lblUpdateMessage.Visible = False
    End Sub

    ''' <summary>
    ''' Header text is the project name plus a fixed suffix, e.g. project "Alpha" gives "Alpha
    ''' Project Employee Role Rates ".
    ''' </summary>
    Private Sub LoadTag()
        'Tag StartTags and FileDownload
        Dim objTagStartTags As UserControl = Page.FindControl("tagStartTags")
        Dim tagStartTags As StartTags = objTagStartTags
        tagStartTags.SetFilePrivileges()
        'Tag Header
        Dim objTagHeader As UserControl = Page.FindControl("tagHeader")
        Dim tagHeader As HeaderTag = objTagHeader
        tagHeader.strHeader = objProject.ProjectName + " Project Employee Role Rates "
    End Sub
    ''' <summary>
    ''' Builds a four-column table with one row per assignment slot, binds it to grdProjectRole,
    ''' then fills each row's dropdowns through FillGrid.
    ''' </summary>
    Private Sub DataGrid()
        'Create DataTable object.
        Dim dt As New DataTable
        Dim dtcProjectRoleId, dtcEmployeeId, dtcProjectRoleEmployeeId, dtcSelected As DataColumn
        ''''''''''''''''''''''''''''''''''''''''''
        'ProjectRoleId
        dtcProjectRoleId = New DataColumn
        dtcProjectRoleId.ColumnName = "ProjectRoleId"
        dtcProjectRoleId.DataType = System.Type.GetType("System.Guid")
        dt.Columns.Add(dtcProjectRoleId)
        ''''''''''''''''''''''''''''''''''''''''''
        'EmployeeId
        dtcEmployeeId = New DataColumn
        dtcEmployeeId.ColumnName = "EmployeeId"
        dtcEmployeeId.DataType = System.Type.GetType("System.Guid")
        dt.Columns.Add(dtcEmployeeId)
        ''''''''''''''''''''''''''''''''''''''''''
        'ProjectRoleEmployeeId
        dtcProjectRoleEmployeeId = New DataColumn
        dtcProjectRoleEmployeeId.ColumnName = "ProjectRoleEmployeeId"
        dtcProjectRoleEmployeeId.DataType = System.Type.GetType("System.Guid")
        dt.Columns.Add(dtcProjectRoleEmployeeId)
        ''''''''''''''''''''''''''''''''''''''''''
        'Selected
        dtcSelected = New DataColumn
        dtcSelected.ColumnName = "Selected"
        dtcSelected.DataType = System.Type.GetType("System.Boolean")
        dt.Columns.Add(dtcSelected)
        ''''''''''''''''''''''''''''''''''''''''''
        Dim listprs As New ArrayList
        ' Only the project id and the signed-in account id are passed as real values; the
        ' remaining arguments are empty strings, 1/1/1900 dates and False.
        listprs = objProjectRoleEmployees.GetProjectRoleEmployees(True, "", "", strProjectId, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", False, "")
        ' Once any assignment is saved for this project and account, the grid shows the saved rows
        ' and the rate details are not used to build rows.
        If listprs.Count > 0 Then
            Dim objProjectRoleEmployee As TTS.ProjectRoleEmployee
            For Each objProjectRoleEmployee In listprs
                Dim dr As DataRow
                dr = dt.NewRow
                ''''''''''''''''''''''''''''''''''''''''''
                dr("ProjectRoleId") = objProjectRoleEmployee.ProjectRoleId.ToString
                dr("EmployeeId") = objProjectRoleEmployee.EmployeeId.ToString
                dr("ProjectRoleEmployeeId") = objProjectRoleEmployee.ProjectRoleEmployeeId.ToString
                dr("Selected") = objProjectRoleEmployee.Selected
                ''''''''''''''''''''''''''''''''''''''''''
                dt.Rows.Add(dr)
            Next objProjectRoleEmployee
        Else
            Dim objProjectRoleRateDetail As New TTS.ProjectRoleRateDetail
            Dim objProjectRoleRateDetails As New TTS.ProjectRoleRateDetails
            Dim list As New ArrayList
            ' Rate details are fetched for strProjectRoleRateId within the signed-in account.
            list = objProjectRoleRateDetails.GetProjectRoleRateDetails(True, "", strProjectRoleRateId, "", 0, "", 0.0, "", 0.0, False, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "")
            For Each objProjectRoleRateDetail In list
                ' Each rate detail adds NumberOfResources rows: details with 3 and 2 resources
                ' give 5 rows, and a detail with 0 adds none.
                For intCnt As Int16 = 0 To objProjectRoleRateDetail.NumberOfResources - 1
                    Dim dr As DataRow
                    dr = dt.NewRow
                    ''''''''''''''''''''''''''''''''''''''''''
                    dr("ProjectRoleId") = objProjectRoleRateDetail.ProjectRoleId.ToString
                    ' Only the role is set on these rows; EmployeeId and ProjectRoleEmployeeId
                    ' stay unset, so the row starts with no employee and is saved later as a new
                    ' record.
                    dr("Selected") = False
                    ''''''''''''''''''''''''''''''''''''''''''
                    dt.Rows.Add(dr)
                Next
            Next objProjectRoleRateDetail
        End If

        grdProjectRole.DataSource = dt
        grdProjectRole.DataBind()
        ' FillGrid must follow DataBind because it walks the grid items that the bind creates.
        FillGrid()

    End Sub
    ''' <summary>
    ''' For each grid item, reads the bound employee and role ids from hidden labels and passes them
    ''' to the dropdown builders, which preselect them.
    ''' </summary>
    Private Sub FillGrid()
        Dim intP As Integer = 0
        Dim objProjectRole As New TTS.ProjectRole
        Dim intCntr As Int16
        For intCntr = 0 To grdProjectRole.Items.Count - 1
            Dim strEmployeeId As String = CType(grdProjectRole.Items(intCntr).FindControl("labEmployeeId"), Label).Text
            Dim strProjectRoleId As String = CType(grdProjectRole.Items(intCntr).FindControl("labProjectRoleId"), Label).Text
            Dim ddProjectRole As DropDownList = grdProjectRole.Items(intCntr).FindControl("ddProjectRole")
            Dim ddEmployeeName As DropDownList = grdProjectRole.Items(intCntr).FindControl("ddEmployeeName")
            ' Each row queries the full employee and role lists again, so a grid of n rows runs 2n
            ' lookups.
            EmployeeDropDown(ddEmployeeName, strEmployeeId)
            ProjectRoleDropDown(ddProjectRole, strProjectRoleId)
        Next
    End Sub
    ''' <summary>
    ''' Adds a "&lt;Select&gt;" entry at the top of the list; SelectedValue is set before DataBind
    ''' and applied once the items exist, and an empty employee id leaves the first entry,
    ''' "&lt;Select&gt;", selected.
    ''' </summary>
    Private Sub EmployeeDropDown(ByRef ddEmployeeName As DropDownList, ByVal strEmployeeId As String)
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim list As New ArrayList
        list = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, Nothing, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", Nothing, "", Nothing, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
        objEmployee.EmployeeId = New Guid("00000000-0000-0000-0000-000000000000")
        objEmployee.FirstName = "<Select>"
        list.Insert(0, objEmployee)
        ddEmployeeName.DataSource = list
        ddEmployeeName.DataValueField = "EmployeeId"
        ddEmployeeName.DataTextField = "FullName"
        If strEmployeeId.Length > 0 Then
            ddEmployeeName.SelectedValue = strEmployeeId
        End If
        ddEmployeeName.DataBind()
    End Sub
    ''' <summary>
    ''' No blank entry is added and SelectedValue is always set, so the row's ProjectRoleId must be
    ''' one of the returned roles, because ASP.NET rejects a selected value that is not among the
    ''' bound items.
    ''' </summary>
    Private Sub ProjectRoleDropDown(ByRef ddProjectRole As DropDownList, ByVal strProjectRole As String)
        Dim objProjectRole As New TTS.ProjectRole
        Dim objProjectRoles As New TTS.ProjectRoles
        Dim list As New ArrayList
        list = objProjectRoles.GetProjectRoles(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        ddProjectRole.DataSource = list
        ddProjectRole.DataValueField = "ProjectRoleId"
        ddProjectRole.DataTextField = "Name"
        ddProjectRole.SelectedValue = strProjectRole
        ddProjectRole.DataBind()
    End Sub
    ''' <summary>
    ''' For each grid row, loads the existing assignment when the row has an id or starts a new one,
    ''' copies in the dropdown and checkbox values, and saves it; after every row is saved, the user
    ''' goes to Project.aspx.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        Dim objProjectRole As New TTS.ProjectRole
        Dim objProjectRoles As New TTS.ProjectRoles
        Dim objEmployee As New TTS.Employee
        Dim objEmployees As New TTS.Employees
        Dim strProjectRoleEmployeeId As String = ""
        Dim intCntr As Int32 = 0
        For intCntr = 0 To grdProjectRole.Items.Count - 1
            Dim ddProjectRole As DropDownList = grdProjectRole.Items(intCntr).FindControl("ddProjectRole")
            Dim ddEmployeeName As DropDownList = grdProjectRole.Items(intCntr).FindControl("ddEmployeeName")
            strProjectRoleEmployeeId = CType(grdProjectRole.Items(intCntr).FindControl("labProjectRoleEmployeeId"), Label).Text
            Dim objCheckBox As Boolean = CType(grdProjectRole.Items(intCntr).FindControl("chkStatus"), CheckBox).Checked
            If strProjectRoleEmployeeId.Length > 0 Then
                objProjectRoleEmployee = objProjectRoleEmployees.GetById(strProjectRoleEmployeeId)
            Else
                objProjectRoleEmployee = New TTS.ProjectRoleEmployee
            End If
            ''''''''''''''''''''''''''''''''''''''''''''''''
            objProjectRoleEmployee.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ' Converts the server's current time into the employee's time zone, which is looked up
            ' by the TimeZoneValue stored in session.
            objProjectRoleEmployee.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            ' Creator and creation date are set only for new records, so existing records keep
            ' their original values.
            If strProjectRoleEmployeeId.Length = 0 Then
                objProjectRoleEmployee.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
                objProjectRoleEmployee.CreationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            End If
            objProjectRoleEmployee.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
            objProjectRoleEmployee.ProjectId = New Guid(strProjectId)
            ' Employee and role come from the dropdowns, not from the labels, so the user's
            ' current choices are what gets stored.
            objProjectRoleEmployee.EmployeeId = New Guid(ddEmployeeName.SelectedValue)
            objProjectRoleEmployee.ProjectRoleId = New Guid(ddProjectRole.SelectedValue)
            objProjectRoleEmployee.Selected = objCheckBox
            ' Saves run one row at a time, so a failure on a later row leaves the earlier rows
            ' already saved.
            SaveValues()
        Next
        Response.Redirect("Project.aspx")
    End Sub

    ''' <summary>
    ''' Only a TTS.TSException is caught and sent to the error page; any other exception type passes
    ''' up to the caller.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objProjectRoleEmployees.Save(objProjectRoleEmployee, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the role rate list of the same project.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Response.Redirect("ProjectRoleRate.aspx?ProjectId=" & strProjectId)
    End Sub
End Class
