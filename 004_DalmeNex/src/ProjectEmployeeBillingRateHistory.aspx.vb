' A web page for one project, work type and employee, named by three GUIDs in the query string,
' that lets a signed-in user list, add, edit, change the status of and export billing-rate history
' rows. Page_Load checks access and binds the grid on first load. Paging, sorting and search
' rebuild the grid through BindGrid, and selecting a row fills the edit panel through SetValue.
' The selected row's id is carried between postbacks in ViewState("IDExpr"), which GetValuse uses
' to choose between updating and creating before SaveValues persists the page-level record object.
' Four export handlers query the same rows without the id column and stream them as Word, Excel,
' PDF or CSV downloads.
Imports TTS
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Text
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text.pdf

Public Class ProjectEmployeeBillingRateHistory
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load on every request by the account's preferences, whose PageSize sets the
    ''' grid page size on first load.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Page-level record that SetValue, GetValuse, the delete handler and SaveValues all read and
    ''' overwrite. A new instance is built on each request, so handlers reload it by id before
    ''' editing.
    ''' </summary>
    Dim objProjectEmployeeBillingRateHistory As New TTS.ProjectEmployeeBillingRateHistory
    Dim objProjectEmployeeBillingRateHistorys As New TTS.ProjectEmployeeBillingRateHistorys
    Dim objProject As New TTS.Project
    Dim objProjects As New TTS.Projects
    ''' <summary>
    ''' Passed as the third argument to TTS.Utilities.GetStatus when the status radio list is
    ''' filled.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' These three ids come from the query string in Page_Load and are checked to parse as GUIDs.
    ''' Every query and every saved record is scoped by them.
    ''' </summary>
    Dim strProjectId As String = ""
    Dim strWorkTypeId As String = ""
    Dim strEmployeeId As String = ""

    ''' <summary>
    ''' Holds the most recent query result and is replaced each time the grid is bound.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Grid column list. SQL Server CONVERT style 107 gives "Mon dd, yyyy", and LEFT(...,12) keeps
    ''' exactly those 12 characters, so the dates arrive as text.
    ''' </summary>
    Private strField() As String = {"tblProjectEmployeeBillingRateHistory.ProjectEmployeeBillingRateHistoryId", _
        "tblProjectEmployeeBillingRateHistory.BillingRate", "tblProjectEmployeeBillingRateHistory.EmployeeRate", _
        "  LEFT(CONVERT(VARCHAR,tblProjectEmployeeBillingRateHistory.StartDate, 107), 12) as StartDate", "  LEFT(CONVERT(VARCHAR,tblProjectEmployeeBillingRateHistory.EnadDate, 107), 12) as EnadDate", _
        "tblStatus.Name as StatusName"}

    ''' <summary>
    ''' Same columns without the id, used only by the exports so downloaded files carry no GUID
    ''' column.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblProjectEmployeeBillingRateHistory.BillingRate", _
        "tblProjectEmployeeBillingRateHistory.EmployeeRate", _
        "  LEFT(CONVERT(VARCHAR,tblProjectEmployeeBillingRateHistory.StartDate, 107), 12) as StartDate", "  LEFT(CONVERT(VARCHAR,tblProjectEmployeeBillingRateHistory.EnadDate, 107), 12) as EnadDate", _
        "tblStatus.Name as StatusName"}

    ''' <summary>
    ''' Left outer join, so history rows with no matching status still appear, with a null
    ''' StatusName.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblProjectEmployeeBillingRateHistory.StatusId = tblStatus.StatusId"}

    ''' <summary>
    ''' Runs on every request. The session check, the three GUID checks and the account match must
    ''' all pass before any data is loaded, and each failure calls Response.End, which stops the
    ''' request at that point.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Holds the parse result, but only the success flag is used; the original strings are kept
        ' in the fields.
        Dim gParsedId As Guid
        strProjectId = Request.QueryString("ProjectId")
        If strProjectId = Nothing OrElse Not Guid.TryParse(strProjectId, gParsedId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        strWorkTypeId = Request.QueryString("WorkTypeId")
        If strWorkTypeId = Nothing OrElse Not Guid.TryParse(strWorkTypeId, gParsedId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        strEmployeeId = Request.QueryString("EmployeeId")
        If strEmployeeId = Nothing OrElse Not Guid.TryParse(strEmployeeId, gParsedId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Rejects a project that belongs to a different account from the one in the signed-in
        ' employee's session.
        objProject = objProjects.GetById(strProjectId)
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' The tag controls and the client script registration are set on every request, postbacks
        ' included, because their settings are not restored from state.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' Grid, labels and status list are bound only on first load. On postbacks they are
        ' restored from view state and rebound only by the handlers that change them.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag
            tagNavigation = CType(Me.Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavigation
                .AddLink("Project", "Project.aspx")
                .AddLink("Project Employee Rates", "ProjectEmployeeRate.aspx?projectId=" & strProjectId)
                .AddLink("Project Employee Billing Rate History", "ProjectEmployeeBillingRateHistory.aspx")
            End With

            Dim tagMenu As MenuTag
            tagMenu = CType(Me.Page.FindControl("tagMenu"), MenuTag)
            With tagMenu
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Project Employee Billing Rate History"
                .strMenuSub = "Project Employee Billing Rate History"
            End With

            DateLabel()
            DataGrid()
            FillStatusRadioList()
        End If
    End Sub

    ''' <summary>
    ''' Finds the shared header and form tag controls by id, applies file privileges and gives each
    ''' the same heading. FindControl returns Nothing if a tag is missing from the markup, which
    ''' would fail on the next member access.
    ''' </summary>
    Private Sub LoadTag()

        Dim tagStartTags As StartTags
        tagStartTags = CType(Me.Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag
        tagHeader = CType(Me.Page.FindControl("tagHeader"), HeaderTag)
        With tagHeader
            .strHeader = "Project Employee Billing Rate History"
        End With

        Dim tagFormA As FormTagA
        tagFormA = CType(Me.Page.FindControl("tagFormA"), FormTagA)
        With tagFormA
            .strHeader = "Project Employee Billing Rate History"
        End With

        Dim tagFormC As FormTagC
        tagFormC = CType(Me.Page.FindControl("tagFormC"), FormTagC)
        With tagFormC
            .strHeader = "Project Employee Billing Rate History"
        End With
    End Sub

    ''' <summary>
    ''' Binds the status options from TTS.Utilities.GetStatus, with StatusId as each item's value.
    ''' SetValuesStatus and GetValuse match and parse against that value.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim alList As ArrayList
        Dim objStatus As New TTS.Status
        alList = New ArrayList
        Try
            alList = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch exc As Exception
            Session("ses_objException") = exc
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = alList

        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Set before DataBind; ClearValue later sets the selection to index 1.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the first radio item whose value equals the given status id string. If nothing
    ''' matches, the current selection is left as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim iCount As Integer = 0
        For iCount = 0 To radStatus.Items.Count - 1
            If (strStatusId = radStatus.Items(iCount).Value) Then
                radStatus.SelectedIndex = iCount
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Queries the history rows for this account, project, employee and work type without sorting,
    ''' and binds them straight to the grid. It is called after each save or delete to show fresh
    ''' data.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistoryDataTable(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strProjectId, strEmployeeId, strWorkTypeId)
        Catch exc As Exception
            Session("ses_objException") = exc
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result still binds an empty grid, so the label is the only sign that no rows
        ' exist.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No ProjectEmployeeBillingRateHistory found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Returns True if any grid row's start date is before the project's StartDate or its end date
    ''' is after its DueDate, and shows that row's warning label. Blank boxes are skipped. For
    ''' example, with a project starting 3/1/2020, a row start of 2/15/2020 returns True. Text that
    ''' is not a date makes CType throw.
    ''' </summary>
    Public Function CheckDate() As Boolean
        Dim blnResult As Boolean = False
        For i As Integer = 0 To Grd.Rows.Count - 1
            Dim txtStartDate As TextBox = CType(Grd.Rows(i).FindControl("txtStartDate"), TextBox)
            Dim txtEndDate As TextBox = CType(Grd.Rows(i).FindControl("txtEndDate"), TextBox)
            Dim lblStartDate As Label = CType(Grd.Rows(i).FindControl("lblStartDate"), Label)
            Dim lblEndDate As Label = CType(Grd.Rows(i).FindControl("lblEndDate"), Label)

            ' All rows are checked with no early exit, so every out-of-range row gets its label
            ' shown, not only the first.
            If txtStartDate.Text.Length > 0 Then
                If (CType(txtStartDate.Text, Date) < objProject.StartDate) Then
                    blnResult = True
                    lblStartDate.Visible = True
                End If
            End If
            If (txtEndDate.Text.Length > 0) Then
                If (CType(txtEndDate.Text, Date) > objProject.DueDate) Then
                    blnResult = True
                    lblEndDate.Visible = True
                End If
            End If
        Next
        Return blnResult
    End Function
    ''' <summary>
    ''' Hides the start and end warning labels on every row currently in the grid. blnResult is not
    ''' used here.
    ''' </summary>
    Public Sub DateLabel()
        Dim blnResult As Boolean = False
        For i As Integer = 0 To Grd.Rows.Count - 1
            Dim lblStartDate As Label = CType(Grd.Rows(i).FindControl("lblStartDate"), Label)
            Dim lblEndDate As Label = CType(Grd.Rows(i).FindControl("lblEndDate"), Label)
            lblStartDate.Visible = False
            lblEndDate.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Re-queries and rebinds with the current sort for the new page. Any search filter and any
    ''' open edit are dropped.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Loads the chosen row into the edit panel. Its DataKey is kept in ViewState so the update and
    ''' delete postbacks know which record to reload.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue((Grd.DataKeys(e.NewSelectedIndex).Value.ToString))

        upAddIn.Visible = True
        ' Save, update and delete read the id from ViewState, because the page-level object does
        ' not survive between requests.
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Toggles the direction when the same column is clicked again and starts at ascending for a
    ''' new column. For example, BillingRate gives "BillingRate ASC", a second click gives
    ''' "BillingRate DESC", and a click on StatusName gives "StatusName ASC". The leading space in
    ''' the stored direction lets the two values be joined directly.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' On the first sort both ViewState entries are Nothing. VB compares Nothing with the sort
        ' expression as an empty string, so this takes the Else branch and stores " ASC".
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
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Re-queries the rows and wraps them in a DataView sorted by the stored expression and
    ''' direction. With no stored sort, the table's default, unsorted view is returned.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistoryDataTable(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strProjectId, strEmployeeId, strWorkTypeId)
        Catch exc As Exception
            Session("ses_objException") = exc
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' A DataView with a Sort naming a column not in the table throws, so the stored expression
        ' must be one of the grid's column names.
        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Returns a DataView filtered by the search text across several named columns, plus an id
    ''' match on the digits found in the text. No sort is applied.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView

        Try
            dt = objProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistoryDataTable(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strProjectId, strEmployeeId, strWorkTypeId)
        Catch exc As Exception
            Session("ses_objException") = exc
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        ' Keeps only the digits for the id test. For example, "ab12c3" becomes 123. With no digits
        ' TryParse fails, number stays 0, and the clause becomes "ID IN (0)".
        Dim s As String = strSearch
        Dim rgx As Regex = New Regex("[^0-9]")
        s = rgx.Replace(s, "")
        Dim number As Integer
        Int32.TryParse(s, number)

        ' Doubles single quotes and wraps [, ], * and % in brackets, so they match as literal
        ' characters inside a RowFilter LIKE pattern. For example, O'Brien% becomes O''Brien[%].
        Dim strSafeSearch As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' Every column named in this RowFilter must exist in the table. DataView throws when the
        ' filter refers to a column the query did not return.
        dv.RowFilter = "Name LIKE '%" & strSafeSearch & "%' Or EmailAddress  LIKE '%" & strSafeSearch & "%' Or DepartmentName  LIKE '%" & strSafeSearch & "%' Or LocationName  LIKE '%" & strSafeSearch & "%'  Or StatusName  LIKE '%" & strSafeSearch & "%' Or ID  IN (" & number & ")"
        Return dv
    End Function

    ''' <summary>
    ''' Puts the panel back into add mode: the inputs are emptied, the grid selection and the stored
    ''' id are cleared, and the save buttons are shown while update and delete are hidden.
    ''' </summary>
    Private Sub ClearValue()
        txtBillingRate.Text = ""
        txtEmployeeRate.Text = ""
        txtStartDate.Text = ""
        txtEnadDate.Text = ""

        ' Selects the second status option, so the list must hold at least two items when this
        ' runs.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Fetches one record by id into the page-level object, fills the inputs and switches the panel
    ''' to edit mode.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProjectEmployeeBillingRateHistory = objProjectEmployeeBillingRateHistorys.GetById(strID)
        Catch exc As Exception
            Session("ses_objException") = exc
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Zero rates and the 1/1/1900 date are the stored markers for "not set" and are shown as
        ' blank. GetValuse turns blanks back into these values.
        txtBillingRate.Text = IIf(objProjectEmployeeBillingRateHistory.BillingRate = 0, "", objProjectEmployeeBillingRateHistory.BillingRate)
        txtEmployeeRate.Text = IIf(objProjectEmployeeBillingRateHistory.EmployeeRate = 0, "", objProjectEmployeeBillingRateHistory.EmployeeRate)
        ' ToShortDateString uses the server culture, and GetValuse parses the text back with that
        ' same culture.
        txtStartDate.Text = IIf(objProjectEmployeeBillingRateHistory.StartDate = #1/1/1900#, "", objProjectEmployeeBillingRateHistory.StartDate.ToShortDateString)
        txtEnadDate.Text = IIf(objProjectEmployeeBillingRateHistory.EnadDate = #1/1/1900#, "", objProjectEmployeeBillingRateHistory.EnadDate.ToShortDateString)

        SetValuesStatus(objProjectEmployeeBillingRateHistory.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The confirmation message names the record by its billing rate.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ProjectEmployeeBillingRateHistory named " & objProjectEmployeeBillingRateHistory.BillingRate & " ?')"
    End Sub

    ''' <summary>
    ''' Text in the search box filters through the search overload, and an empty box rebinds
    ''' everything with the current sort. In both cases the edit panel is reset.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String
        strSearch = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Saves only when CheckDate finds no out-of-range dates. Otherwise the warning labels stay
    ''' visible and nothing is written.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not (CheckDate()) Then
            If ViewState("IDExpr") IsNot Nothing Then
                Try
                    ' Reloads the stored record so that fields not on the form keep their saved
                    ' values when GetValuse overlays the inputs.
                    objProjectEmployeeBillingRateHistory = objProjectEmployeeBillingRateHistorys.GetById(ViewState("IDExpr").ToString)
                Catch exc As Exception
                    Session("ses_objException") = exc
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
            ' The record reloaded above must be in place before GetValuse, whose edit branch fills
            ' ids and audit fields on that object.
            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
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
    ''' Does nothing unless a row has been selected, because the id comes from ViewState.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                ' Sets the record to a fixed status id and keeps the returned object. That object
                ' is then passed to SaveValues, so the row is saved with the new status rather
                ' than removed.
                objProjectEmployeeBillingRateHistory = objProjectEmployeeBillingRateHistorys.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch exc As Exception
                Session("ses_objException") = exc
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
    ''' Adds or updates without the CheckDate test, then closes the panel and rebinds the grid.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Same as save, but leaves the panel open so another entry can be typed at once.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the inputs onto the page-level object. When ViewState holds a selected id, it fills
    ''' modification fields. Otherwise it fills creation and status fields for a new record.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objProjectEmployeeBillingRateHistory.ProjectEmployeeBillingRateHistoryId = New Guid(ViewState("IDExpr").ToString)
            ' On a status change, SetStatusGUID replaces the whole object with the one it returns.
            ' The lines after this one then set their fields on that returned object.
            If (objProjectEmployeeBillingRateHistory.StatusId <> New Guid(radStatus.SelectedItem.Value)) Then
                objProjectEmployeeBillingRateHistory = objProjectEmployeeBillingRateHistorys.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            objProjectEmployeeBillingRateHistory.ModificationDate = Now
            objProjectEmployeeBillingRateHistory.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            ' A new record takes its status from the radio list and stamps the creation and
            ' status-change times with the same moment.
            objProjectEmployeeBillingRateHistory.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProjectEmployeeBillingRateHistory.StatusChangeDate = Now
            objProjectEmployeeBillingRateHistory.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objProjectEmployeeBillingRateHistory.CreationDate = Now
        End If
        ' Both branches scope the record to the query-string ids and the session account, so it
        ' cannot be saved under another project or account from the form.
        objProjectEmployeeBillingRateHistory.EmployeeId = New Guid(strEmployeeId.ToString)
        objProjectEmployeeBillingRateHistory.WorkTypeId = New Guid(strWorkTypeId.ToString)
        objProjectEmployeeBillingRateHistory.ProjectId = New Guid(strProjectId.ToString)
        objProjectEmployeeBillingRateHistory.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' A blank box becomes 0. Otherwise the text is converted when it is assigned, and
        ' non-numeric text throws an InvalidCastException.
        objProjectEmployeeBillingRateHistory.BillingRate = IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text)
        objProjectEmployeeBillingRateHistory.EmployeeRate = IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text)
        ' A blank date becomes the 1/1/1900 marker. Other text is parsed with the server culture.
        objProjectEmployeeBillingRateHistory.StartDate = IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text)
        objProjectEmployeeBillingRateHistory.EnadDate = IIf(txtEnadDate.Text = "", #1/1/1900#, txtEnadDate.Text)
    End Sub

    ''' <summary>
    ''' Only TSException is sent to the error page. Any other exception from Save goes up to the
    ''' page's normal error handling.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objProjectEmployeeBillingRateHistorys.Save(objProjectEmployeeBillingRateHistory, False, True)
        Catch exc As TSException
            Session("ses_objException") = exc
            Response.Redirect("ErrorPage.aspx")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected item's value as a GUID. When the list is empty nothing is assigned, so
    ''' the function returns Guid.Empty.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Renders the rows as an HTML table through a throwaway DataGrid and sends that HTML under a
    ''' Word content type and a .doc file name.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim response As HttpResponse = HttpContext.Current.Response

        response.Clear()
        response.Charset = ""

        ' The body is HTML, and only this content type and the file extension make it open as a
        ' Word document.
        response.ContentType = "application/vnd.ms-word "

        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistoryDataTable(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectId, strEmployeeId, strWorkTypeId)
                Catch exc As Exception
                    Session("ses_objException") = exc
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()

                dg.RenderControl(hw)

                response.Write(sw.ToString())

                ' Response.End stops the page here, so no normal page markup is added after the
                ' exported table.
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML-table export as the Word handler, sent with an Excel content type and an .xls file
    ''' name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim response As HttpResponse = HttpContext.Current.Response

        response.Clear()
        response.Charset = ""

        response.ContentType = "application/vnd.ms-excel"

        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistoryDataTable(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectId, strEmployeeId, strWorkTypeId)
                Catch exc As Exception
                    Session("ses_objException") = exc
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()

                dg.RenderControl(hw)

                response.Write(sw.ToString())

                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the table as HTML, then has iTextSharp's HTMLWorker parse it into an A4 PDF written
    ''' straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim response As HttpResponse = HttpContext.Current.Response

        response.Clear()
        response.Charset = ""

        response.ContentType = "application/pdf"

        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid

                Try
                    dg.DataSource = objProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistoryDataTable(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectId, strEmployeeId, strWorkTypeId)
                Catch exc As Exception
                    Session("ses_objException") = exc
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()

                dg.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())

                ' The margins are left, right, top and bottom in points, with no bottom margin.
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be bound to the document before Open, so that everything parsed
                ' afterwards streams into the response.
                PdfWriter.GetInstance(pdfDoc, response.OutputStream)

                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()

                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV in memory from the same id-less query: a header row of column names, then one
    ''' line per data row, with CRLF line endings.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dtEvents As New DataTable
        Dim sb As New StringBuilder
        Try
            dtEvents = objProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistoryDataTable(True, "", 0, 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strProjectId, strEmployeeId, strWorkTypeId)
        Catch exc As Exception
            Session("ses_objException") = exc
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Header names are not quoted, and every field, the last included, is followed by a comma.
        For k As Integer = 0 To dtEvents.Columns.Count - 1
            'add separator
            sb.Append(dtEvents.Columns(k).ColumnName + ","c)
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        ' Inner quotes are doubled. For example, He said "hi" is written as "He said ""hi""",
        For i As Integer = 0 To dtEvents.Rows.Count - 1
            ' Values are quoted, so a value holding a comma stays one field.
            For k As Integer = 0 To dtEvents.Columns.Count - 1
                'add separator
                sb.Append("""" & dtEvents.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        ' Buffering is on, so Flush sends the whole file before Response.End stops the page.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
End Class
