' Serves a page that lists, adds, edits, status-changes and exports the billing-rate history rows
' for one project role and work type in a project, with all three ids taken from the query string.
' Page_Load first checks the session, then checks that the project belongs to the signed-in
' employee's account, and binds the grid on the first request. Selecting a grid row stores that
' row's key in ViewState under IDExpr. GetValuse and the update and delete handlers read that key
' to tell an edit from an insert, and ClearValue resets it. Every save runs GetValuse, then
' SaveValues, then a rebind, and every query repeats the same data-table call with the page's
' field list, join and ids.
Imports System.Collections
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Net.Mail
Partial Class ProjectRoleBillingRateHistory
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Preferences are reloaded in Page_Load on every request, but only the page size is read from
    ''' them, and only on the first request.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Working record that SetValue or the update and delete handlers fill, GetValuse changes and
    ''' SaveValues writes. Page fields do not survive postbacks, so each handler reloads it from the
    ''' ViewState id when it needs an existing row.
    ''' </summary>
    Dim objProjectRoleBillingRateHistory As New TTS.ProjectRoleBillingRateHistory
    Dim objProjectRoleBillingRateHistorys As New TTS.ProjectRoleBillingRateHistorys


    ''' <summary>
    ''' Passed straight to TTS.Utilities.GetStatus when the status radio list is built.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Loaded in Page_Load on each request, so CheckDate can compare row dates against its
    ''' StartDate and DueDate.
    ''' </summary>
    Dim objProject As New TTS.Project
    Dim objProjects As New TTS.Projects

    ''' <summary>
    ''' Filled from the query string in Page_Load and reused as a filter in every data-table query.
    ''' GetValuse also turns it into a Guid foreign key, so text that is not a valid Guid throws
    ''' there.
    ''' </summary>
    Private strProjectId As String = ""
    Private strProjectRoleId As String = ""
    Private strWorkTypeId As String = ""


    ''' <summary>
    ''' Holds the most recent query result, which DataGrid and both BindGrid overloads overwrite.
    ''' </summary>
    Dim dt As New DataTable

    ''' <summary>
    ''' Column list for the grid query, whose first entry is the row id read back through the grid's
    ''' data keys. Dates are formatted in SQL Server with style 107, the "Mon dd, yyyy" pattern, and
    ''' LEFT(...,12) keeps those 12 characters, so the grid receives text rather than date values.
    ''' </summary>
    Dim strField() As String = {"tblProjectRoleBillingRateHistory.ProjectRoleBillingRateHistoryId",
                                "tblProjectRoleBillingRateHistory.BillingRate",
                                "tblProjectRoleBillingRateHistory.EmployeeRate",
                                "  LEFT(CONVERT(VARCHAR,tblProjectRoleBillingRateHistory.StartDate, 107), 12) as StartDate",
                                "  LEFT(CONVERT(VARCHAR,tblProjectRoleBillingRateHistory.EnadDate, 107), 12) as EnadDate",
                                "tblStatus.Name as StatusName"}

    ''' <summary>
    ''' Same columns without the id; the four export handlers use it so exported files carry no key
    ''' column.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblProjectRoleBillingRateHistory.BillingRate",
                                "tblProjectRoleBillingRateHistory.EmployeeRate",
                                "  LEFT(CONVERT(VARCHAR,tblProjectRoleBillingRateHistory.StartDate, 107), 12) as StartDate",
                                "  LEFT(CONVERT(VARCHAR,tblProjectRoleBillingRateHistory.EnadDate, 107), 12) as EnadDate",
                                "tblStatus.Name as StatusName"}

    ''' <summary>
    ''' The left outer join keeps history rows whose StatusId has no match in tblStatus, and those
    ''' rows get a null StatusName.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblProjectRoleBillingRateHistory.StatusId = " +
          "tblStatus.StatusId"}

    ''' <summary>
    ''' Runs the access checks in a fixed order (session, then the three query-string ids, then
    ''' project ownership) before any page setup, and each failed check ends the response.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session object type means no one is signed in, so the request goes to the
        ' login page.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strProjectId = Request.QueryString("ProjectId")
        ' In Visual Basic, comparing a string to Nothing with = is also true for an empty string,
        ' so a ProjectId parameter that is present with no value is refused as well.
        If (strProjectId = Nothing) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()

        End If
        strProjectRoleId = Request.QueryString("ProjectRoleId")
        If (strProjectRoleId = Nothing) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()

        End If
        strWorkTypeId = Request.QueryString("WorkTypeId")
        If (strWorkTypeId = Nothing) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()

        End If
        ' The project must belong to the same account as the signed-in employee; otherwise the
        ' page stops with the refusal text before any grid or form code runs.
        objProject = objProjects.GetById(strProjectId)
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' The page tags and the client table script are set on every request, postbacks included,
        ' so they are in place each time the page renders.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables",
                                                 "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session.Item("ses_objEmployee") _
                                                           .AccountId.ToString)
        ' Page size, navigation, menu and the first grid binding are set only once; on postbacks
        ' the grid keeps its rows from view state, and handlers rebind it when needed.
        If Not IsPostBack Then

            Grd.PageSize = GeneralPreferences.PageSize().Size
            Dim nav As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With nav
                .AddLink("Project", "Project.aspx")
                ' Passes the project id along so the back link returns to the role-rate list of
                ' the same project.
                .AddLink("Project Role Rates", "ProjectRoleRate.aspx?projectId=" & strProjectId)
                .AddLink("Project Role Billing Rate History", "ProjectRoleBillingRateHistory.aspx")
            End With

            With CType(Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Project Role Billing Rate History"
                .strMenuSub = "Project Role Billing Rate History"
            End With

            ' DateLabel runs before DataGrid, so it acts only on the rows the grid holds at that
            ' moment.
            DateLabel()
            DataGrid()
            FillStatusRadioList()
        End If
    End Sub

    Private Sub LoadTag()

        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = "Project Role Billing Rate History"

        Dim tagFormA As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        tagFormA.strHeader = "Project Role Billing Rate History"

        Dim tagFormC As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = "Project Role Billing Rate History"

    End Sub

    '' Fill Status Radio.
    Private Sub FillStatusRadioList()

        Dim objStatus As New TTS.Status
        Dim ar As New ArrayList

        Try
            ' We don't want to allow adding a new state with the InActive status
            ar = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            ' save error in session object
            Session.Item("ses_objException") = ex
            ' redirect to error page
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Selects the first item at bind time, whereas ClearValue later selects the second item.
        radStatus.DataSource = ar

        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the radio item whose value equals the given status id, using an exact string
    ''' comparison; if no item matches, the current selection stays as it was.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim x As Integer

        For x = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(x).Value Then
                radStatus.SelectedIndex = x
                Exit For
            End If
        Next
    End Sub

    'Setting the Data table and the data values to the grid
    Private Sub DataGrid()
        ' Try to Get the data Defaults 
        Try
            ' Every filter except the account and the three query-string ids is left empty, zero
            ' or at 1/1/1900. This same call is repeated in both BindGrid overloads and in the
            ' exports, so any change to its arguments must be made in each place.
            dt = objProjectRoleBillingRateHistorys.GetProjectRoleBillingRateHistoryDataTable(True, "",
              0, 0, #1/1/1900#, #1/1/1900#, "",
              #1/1/1900#, #1/1/1900#, "",
              #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strProjectRoleId, strProjectId, strWorkTypeId)

        Catch ex As Exception
            ' save error in session object
            Session.Item("ses_objException") = ex
            ' redirect to error page
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' bind data table to datagrid and refresh
        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result shows the no-record message instead of an empty grid, and any row hides
        ' the message again.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Project Role Billing Rate History found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Rebinds through BindGrid, so the sort kept in ViewState survives a page change, while any
    ''' search filter is dropped and the search box and edit form are cleared.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging

        Grd.PageIndex = e.NewPageIndex

        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Takes the row's key from DataKeys, loads it into the form through SetValue, and stores it
    ''' under IDExpr so that update and delete act on that record.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' bind clicked record to controls on page footer
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)

        ' update control visibility
        upAddIn.Visible = True
        ' track selected record id in viewstate
        Me.ViewState.Item("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Returns True when any grid row has a start date before the project's StartDate or an end
    ''' date after its DueDate, and shows that row's warning label. For example, a start one day
    ''' before the project start sets the flag, and imgupdate_Click then saves nothing. Blank date
    ''' boxes are skipped, and text that CDate cannot read throws.
    ''' </summary>
    Public Function CheckDate() As Boolean
        Dim bCheckDate As Boolean = False

        ' Checks every row instead of stopping at the first one out of range, so all the warning
        ' labels become visible in one pass.
        For inty As Integer = 0 To Grd.Rows.Count - 1

            Dim dtStartDate As TextBox = CType(Grd.Rows(inty).FindControl("txtStartDate"), TextBox)
            Dim dtEndDate As TextBox = CType(Grd.Rows(inty).FindControl("txtEndDate"), TextBox)

            Dim lblStartDate As Label = CType(Grd.Rows(inty).FindControl("lblStartDate"), Label)
            Dim lblEndDate As Label = CType(Grd.Rows(inty).FindControl("lblEndDate"), Label)

            If dtStartDate.Text.Length > 0 Then

                If CDate(dtStartDate.Text) < objProject.StartDate Then
                    bCheckDate = True
                    lblStartDate.Visible = True

                End If
            End If
            If dtEndDate.Text.Length > 0 Then

                If CDate(dtEndDate.Text) > objProject.DueDate Then
                    bCheckDate = True
                    lblEndDate.Visible = True

                End If
            End If
        Next
        Return bCheckDate
    End Function

    ''' <summary>
    ''' Hides the start and end date warning labels on each row currently in the grid.
    ''' </summary>
    Public Sub DateLabel()
        Dim bCheckDate As Boolean = False

        For inty As Integer = 0 To Grd.Rows.Count - 1

            Dim lblStartDate As Label = CType(Grd.Rows(inty).FindControl("lblStartDate"), Label)
            Dim lblEndDate As Label = CType(Grd.Rows(inty).FindControl("lblEndDate"), Label)
            lblStartDate.Visible = False

            lblEndDate.Visible = False

        Next

    End Sub

    'handle the event sorting of the grid
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting


        ' Clicking the same column toggles the direction, while a different column starts
        ' ascending. For example, a first click on BillingRate stores " ASC", a second click on it
        ' flips that to " DESC", and BindGrid then sorts with "BillingRate DESC".
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not (Me.ViewState("sortExprType") Is Nothing) Then
                If (Me.ViewState("sortExprType") = " DESC") Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf (Me.ViewState("sortExprType") = " ASC") Then
                    Me.ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            Me.ViewState("sortExprType") = " ASC"
        End If

        ' Stored after the comparison above, so the next click is compared against this one.
        Me.ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""

    End Sub

    'bind the grid add the sort conditions
    Private Function BindGrid() As DataView

        ' Requeries the data instead of reusing the grid's rows, then applies the ViewState sort
        ' if one was chosen; with no stored expression, the table's default view keeps the query's
        ' order.
        Dim dvGrid As New DataView

        'Get the data table according to the inbox sort
        Try

            dt = objProjectRoleBillingRateHistorys.GetProjectRoleBillingRateHistoryDataTable(True, "",
                                                                                             0, 0, #1/1/1900#, #1/1/1900#, "",
                                                                                             #1/1/1900#, #1/1/1900#, "",
                                                                                             #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strProjectRoleId, strProjectId, strWorkTypeId)
        Catch ex As Exception
            ' save error in session object
            Session.Item("ses_objException") = ex
            ' redirect to error page
            Response.Redirect("ErrorPage.aspx")
        End Try
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''

        'insert the data from the table to the view 
        If Me.ViewState("sortExpr") Is Nothing = False Then
            dvGrid = New DataView
            dvGrid.Table = dt
            ' The direction text begins with a space, so joining the two yields a valid sort
            ' string such as "BillingRate ASC".
            dvGrid.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            dvGrid = dt.DefaultView
        End If

        Return dvGrid

    End Function

    ''' <summary>
    ''' Search variant that requeries, drops any sort, and filters the view with a LIKE match on the
    ''' search text plus an exact match of its digits against the ID column.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView

        Dim dvGrid As New DataView
        Dim strNumeriSearch As String
        Dim intNum As Integer

        'Get the data table according to the inbox sort
        Try
            dt = objProjectRoleBillingRateHistorys.GetProjectRoleBillingRateHistoryDataTable(True, "",
                                                                                             0, 0, #1/1/1900#, #1/1/1900#, "",
                                                                                             #1/1/1900#, #1/1/1900#, "",
                                                                                             #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strProjectRoleId, strProjectId, strWorkTypeId)
        Catch ex As Exception
            ' save error in session object
            Session.Item("ses_objException") = ex
            ' redirect to error page
            Response.Redirect("ErrorPage.aspx")
        End Try
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        dvGrid = New DataView
        dvGrid.Table = dt
        dvGrid.Sort = String.Empty

        strNumeriSearch = strSearch
        Dim rgx As New System.Text.RegularExpressions.Regex("[^0-9]")
        ' Strips every non-digit, so "Rate 12.5" becomes "125". When no digits are left, TryParse
        ' fails and leaves intNum at 0, which makes the ID clause read ID IN (0).
        strNumeriSearch = rgx.Replace(strNumeriSearch, "")

        Integer.TryParse(strNumeriSearch, intNum)

        ' escape quotes so the search text stays a literal in the filter
        Dim strSafeSearch As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")

        ' Besides doubling quotes, the escape above wraps [ ] * % in brackets, which a DataView
        ' LIKE reads as literal characters. For example, a search for 50% becomes the pattern
        ' %50[%]%.
        dvGrid.RowFilter = "Name LIKE '%" & strSafeSearch & "%' " &
       "Or EmailAddress  LIKE '%" & strSafeSearch & "%' " &
       "Or DepartmentName  LIKE '%" & strSafeSearch & "%' " &
       "Or LocationName  LIKE '%" & strSafeSearch & "%' " &
       " Or StatusName  LIKE '%" & strSafeSearch & "%' " &
       "Or ID  IN (" & intNum & ")"
        Return dvGrid

    End Function

    ''' <summary>
    ''' Puts the form in insert mode: it empties the inputs, clears the grid selection and the
    ''' IDExpr key so GetValuse builds a new record, and shows only the save buttons.
    ''' </summary>
    Private Sub ClearValue()

        txtBillingRate.Text = ""
        txtEmployeeRate.Text = ""
        txtStartDate.Text = ""
        txtEnadDate.Text = ""

        ' Selects the second status item, not the first item chosen when the list was bound.
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        Me.ViewState.Item("IDExpr") = Nothing

        ' update control visibility
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads one record by id into the form and switches the buttons to edit mode. A zero rate or a
    ''' 1/1/1900 date is shown as an empty box, which reverses GetValuse storing those values for
    ''' blank input.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)

        Try

            objProjectRoleBillingRateHistory = objProjectRoleBillingRateHistorys.GetById(strID)

        Catch ex As Exception
            ' save error in session object
            Session.Item("ses_objException") = ex
            ' redirect to error page
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' IIf evaluates both branches before choosing one, which is harmless here because neither
        ' branch has side effects.
        txtBillingRate.Text = IIf(objProjectRoleBillingRateHistory.BillingRate = 0, "", _
                                 objProjectRoleBillingRateHistory.BillingRate)
        txtEmployeeRate.Text = IIf(objProjectRoleBillingRateHistory.EmployeeRate = 0, "", _
                                 objProjectRoleBillingRateHistory.EmployeeRate)
        txtStartDate.Text = IIf(objProjectRoleBillingRateHistory.StartDate = #1/1/1900#, "", _
                                 objProjectRoleBillingRateHistory.StartDate.ToShortDateString)
        txtEnadDate.Text = IIf(objProjectRoleBillingRateHistory.EnadDate = #1/1/1900#, "", _
                                 objProjectRoleBillingRateHistory.EnadDate.ToShortDateString)


        SetValuesStatus(objProjectRoleBillingRateHistory.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The browser confirm shows the billing rate, and returning its result cancels the
        ' postback when the user declines.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ProjectRoleBillingRateHistory named " & _
            objProjectRoleBillingRateHistory.BillingRate & " ?')"
    End Sub

    'handle the click event of the  btnSearch  button
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Non-empty search text uses the filtering BindGrid overload and empty text uses the
        ' sorting one; either way the edit form is reset afterwards.
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        ' go back to the dashboard
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Saves an edit only when CheckDate finds no row outside the project's dates. The record is
    ''' reloaded from the ViewState id first because the working record is new on each postback;
    ''' without an id, GetValuse fills a fresh object and the save inserts it.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If CheckDate() = False Then

            If Me.ViewState.Item("IDExpr") Is Nothing = False Then
                ' Get the object by id
                Try
                    objProjectRoleBillingRateHistory = objProjectRoleBillingRateHistorys.GetById(Me.ViewState.Item(
                                                                            "IDExpr").ToString)
                Catch ex As Exception
                    ' save error in session object
                    Session.Item("ses_objException") = ex
                    ' redirect to error page
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If

            'set object types
            GetValuse(True) ' Call Function to Get value From the form

            'Save
            SaveValues()
            ' After saving, the form is cleared and hidden and the grid is requeried so the change
            ' appears.
            ClearValue()

            upAddIn.Visible = False

            'Bind data into grid
            DataGrid()

            ' move focus to grid
            Grd.Focus()

        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Does not remove the row: it sets the selected record to the fixed status id below through
    ''' SetStatusGUID, saves the returned object and refreshes the grid. Nothing happens when no row
    ''' is selected.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If Me.ViewState.Item("IDExpr") Is Nothing = False Then
            Try
                objProjectRoleBillingRateHistory = objProjectRoleBillingRateHistorys.SetStatusGUID(Me.ViewState _
                .Item("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                ' save error in session object
                Session.Item("ses_objException") = ex
                ' redirect to error page
                Response.Redirect("ErrorPage.aspx")
            End Try

            'save
            SaveValues()
            ClearValue()

            'hide the add area (the footer)
            upAddIn.Visible = False

            ' bind data to datagrid
            DataGrid()

            ' move focus to grid
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Insert path: the save button is shown by ClearValue, which also empties IDExpr, so GetValuse
    ''' normally takes its new-record branch.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click

        'GetValues
        GetValuse() ' Call Function to Get value From the form

        'Save
        SaveValues()

        ClearValue()

        'hide the add area (the footer)
        upAddIn.Visible = False

        ' bind data to datagrid
        DataGrid()

        ' move focus to grid
        Grd.Focus()

    End Sub

    ''' <summary>
    ''' Works like imgSave_Click but leaves the add area open, so another rate can be entered right
    ''' away.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()

        'bind data to datagrid
        DataGrid()

    End Sub

    ' set the object values
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        'set object types
        'check if we are editing a record
        If Me.ViewState.Item("IDExpr") Is Nothing = False Then
            ' Edit branch, where the id comes from ViewState. If the chosen status differs from
            ' the loaded one, SetStatusGUID replaces the working object with the one it returns,
            ' and the assignments after this block then overwrite its other fields.
            objProjectRoleBillingRateHistory.ProjectRoleBillingRateHistoryId = _
                New System.Guid(Me.ViewState.Item("IDExpr").ToString)

            'If StatusId changed, update the Status
            'Here StatusId is ProjectStatusId
            If objProjectRoleBillingRateHistory.StatusId <> New System.Guid(radStatus.SelectedItem.Value) Then _
            objProjectRoleBillingRateHistory = objProjectRoleBillingRateHistorys.SetStatusGUID(Me.ViewState _
            .Item("IDExpr").ToString, radStatus.SelectedItem.Value)

            ' Modification fields are set only when editing, while creation fields, along with the
            ' status and its change date, are set only on insert.
            objProjectRoleBillingRateHistory.ModificationDate = Now()
            objProjectRoleBillingRateHistory.ModifyById = New Guid(Session.Item("ses_objEmployee").EmployeeId.ToString)

        Else

            ' Here StatusId is ProjectStatusId
            objProjectRoleBillingRateHistory.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProjectRoleBillingRateHistory.StatusChangeDate = Now()
            objProjectRoleBillingRateHistory.CreatedById = New Guid(Session.Item("ses_objEmployee").EmployeeId.ToString)
            objProjectRoleBillingRateHistory.CreationDate = Now()

        End If

        'set the rest of the objects properties
        objProjectRoleBillingRateHistory.ProjectRoleId = New Guid(strProjectRoleId.ToString)
        ' These key assignments run on both branches, so an edited row is rewritten with this
        ' page's project, role and work type ids and the employee's account.
        objProjectRoleBillingRateHistory.WorkTypeId = New Guid(strWorkTypeId.ToString)
        objProjectRoleBillingRateHistory.ProjectId = New Guid(strProjectId.ToString)

        objProjectRoleBillingRateHistory.AccountId = New Guid(Session.Item("ses_objEmployee").AccountId.ToString)
        ' A blank box stores 0, and text that CDec cannot parse throws here without being caught;
        ' for example, "12.50" stores 12.5.
        objProjectRoleBillingRateHistory.BillingRate = CDec(IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text))
        objProjectRoleBillingRateHistory.EmployeeRate = CDec(IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text))

        ' Blank dates are stored as 1/1/1900, which SetValue later shows as an empty box.
        objProjectRoleBillingRateHistory.StartDate = CDate(IIf(txtStartDate.Text = "",
                                                               #1/1/1900#,
                                                                txtStartDate.Text))

        objProjectRoleBillingRateHistory.EnadDate = CDate(IIf(txtEnadDate.Text = "", #1/1/1900#, txtEnadDate.Text))

    End Sub

    ' save the values of the record
    Private Sub SaveValues()
        ' initialize exception
        Dim ex As TTS.TSException

        ' The catch variable is typed TTS.TSException, so only that exception type goes to the
        ' error page, and any other exception from Save propagates out of the page.
        Try
            objProjectRoleBillingRateHistorys.Save(objProjectRoleBillingRateHistory, False, True)
        Catch ex
            ' save error in session object
            Session.Item("ses_objException") = ex
            ' redirect to error page
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected item's value as a Guid. When the list is empty, the function ends
    ''' without a Return, so Visual Basic yields Guid.Empty.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        'get if exist value from dropdownlist 
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Exports all rows, not just the current grid page. It renders a new DataGrid bound to a fresh
    ''' query as HTML and sends it as an attachment with a Word content type.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim currentResponse As HttpResponse = HttpContext.Current.Response
        currentResponse.Clear()
        currentResponse.Charset = ""
        currentResponse.ContentType = "application/vnd.ms-word "

        currentResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim grid As New System.Web.UI.WebControls.DataGrid()

                Try
                    grid.DataSource = objProjectRoleBillingRateHistorys.GetProjectRoleBillingRateHistoryDataTable(True, "",
                                                                                            0, 0, #1/1/1900#, #1/1/1900#, "",
                                                                                            #1/1/1900#, #1/1/1900#, "",
                                                                                               #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectRoleId, strProjectId, strWorkTypeId)
                Catch ex As Exception
                    ' save error in session object
                    Session.Item("ses_objException") = ex
                    ' redirect to error page
                    currentResponse.Redirect("ErrorPage.aspx")
                End Try
                grid.DataBind()
                grid.RenderControl(hw)

                currentResponse.Write(sw.ToString())
                ' Ending the response after the file is written keeps any page markup out of the
                ' download.
                currentResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same HTML rendering as the Word export, served with an Excel content type and a
    ''' .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim currentResponse As HttpResponse = HttpContext.Current.Response
        currentResponse.Clear()
        currentResponse.Charset = ""
        currentResponse.ContentType = "application/vnd.ms-excel"

        currentResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim grid As New System.Web.UI.WebControls.DataGrid()

                Try
                    grid.DataSource = objProjectRoleBillingRateHistorys.GetProjectRoleBillingRateHistoryDataTable(True, "",
                                                                                            0, 0, #1/1/1900#, #1/1/1900#, "",
                                                                                            #1/1/1900#, #1/1/1900#, "",
                                                                                               #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectRoleId, strProjectId, strWorkTypeId)
                Catch ex As Exception
                    ' save error in session object
                    Session.Item("ses_objException") = ex
                    ' redirect to error page
                    currentResponse.Redirect("ErrorPage.aspx")
                End Try
                grid.DataBind()
                grid.RenderControl(hw)

                currentResponse.Write(sw.ToString())
                currentResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML table, then parses it with iTextSharp's HTMLWorker into an A4 document
    ''' with left, right and top margins of 10 points and a bottom margin of 0.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim currentResponse As HttpResponse = HttpContext.Current.Response
        currentResponse.Clear()
        currentResponse.Charset = ""
        currentResponse.ContentType = "application/pdf"

        currentResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim grid As New System.Web.UI.WebControls.DataGrid()
                Try
                    grid.DataSource = objProjectRoleBillingRateHistorys.GetProjectRoleBillingRateHistoryDataTable(True, "",
                                                                                                                  0, 0, #1/1/1900#, #1/1/1900#, "",
                                                                                                                  #1/1/1900#, #1/1/1900#, "",
                                                                                                                  #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectRoleId, strProjectId, strWorkTypeId)

                Catch ex As Exception
                    ' save error in session object
                    Session.Item("ses_objException") = ex
                    ' redirect to error page
                    currentResponse.Redirect("ErrorPage.aspx")

                End Try
                grid.DataBind()
                grid.RenderControl(hw)

                Dim sr As New System.IO.StringReader(sw.ToString())
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                ' The writer is attached to the response stream before Open, so the parsed content
                ' is written straight into the download.
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDoc, currentResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                currentResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a comma-separated file from a fresh query: a header row of column names, then one
    ''' line per row. Each field is followed by a comma, so every line ends with a trailing comma
    ''' before the CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtTemp As DataTable = New DataTable()


        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

        Try
            dtTemp = objProjectRoleBillingRateHistorys.GetProjectRoleBillingRateHistoryDataTable(True, "",
                                                                                                                  0, 0, #1/1/1900#, #1/1/1900#, "",
                                                                                                                  #1/1/1900#, #1/1/1900#, "",
                                                                                                                  #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectRoleId, strProjectId, strWorkTypeId)
        Catch ex As Exception
            ' save error in session object
            Session.Item("ses_objException") = ex
            ' redirect to error page
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dtTemp.Columns.Count - 1
            'add separator
            sb.Append(dtTemp.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCrLf)
        For i As Integer = 0 To dtTemp.Rows.Count - 1
            For k As Integer = 0 To dtTemp.Columns.Count - 1
                ' quote values that hold a separator or a quote
                Dim strValue As String = dtTemp.Rows(i)(k).ToString()
                ' Wraps a field that holds a comma or quote in quotes and doubles any inner
                ' quotes, so a"b becomes "a""b"; other fields are written unchanged.
                If strValue.Contains(",") OrElse strValue.Contains("""") Then
                    strValue = """" & strValue.Replace("""", """""") & """"
                End If
                'add separator
                sb.Append(strValue + ",")
            Next
            'append new line
            sb.Append(vbCrLf)
        Next
        ' With buffering on, the whole text is flushed at once, and Response.End stops the page
        ' from appending its markup.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

End Class
