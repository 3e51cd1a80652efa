' Lists, searches, sorts, pages, edits and exports the milestones of the one project named by the
' ProjectId query value, for the signed-in employee's account. Page_Load rejects requests with no
' session object type, no ProjectId, or a project whose AccountId differs from the employee's,
' before anything else runs. Every list or export fetches fresh rows through
' TTS.ProjectMilestones.GetProjectMilestoneDataTable. Across postbacks, ViewState("IDExpr") holds
' the key of the milestone open in the form, and ViewState("sortExpr") and
' ViewState("sortExprType") hold the grid sort. The form handlers run GetValuse, then SaveValues,
' then ClearValue, then DataGrid, so the shared objProjectMilestone is filled before it is saved
' and the form is reset before the grid reloads.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Text
Imports TTS
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Class ProjectMilestone
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load by the preferences fetched for the employee's account, and read only
    ''' for the grid page size on first load.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Holds the record being built or edited, and is shared by SetValue, GetValuse, SaveValues and
    ''' the update and delete handlers. In add mode it stays a fresh instance, so GetValuse fills a
    ''' new record.
    ''' </summary>
    Dim objProjectMilestone As New TTS.ProjectMilestone
    Dim objProjectMilestones As New TTS.ProjectMilestones
    ''' <summary>
    ''' Passed as it stands to Utilities.GetStatus when the status list is filled.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim objProject As New TTS.Project
    Dim objProjects As New TTS.Projects
    ''' <summary>
    ''' Each call to DataGrid or BindGrid overwrites this with a new fetch, so it never carries rows
    ''' between requests.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Set from the query string on every request. GetValuse turns it into a Guid, so it must be in
    ''' GUID format for a save to work.
    ''' </summary>
    Dim strProjectId As String = ""
    ''' <summary>
    ''' Grid columns: the key column first, then the milestone date as 12-character text from SQL
    ''' Server CONVERT style 107. Because of that, sorting by MilestoneDate orders the text
    ''' alphabetically, and the search LIKE matches the text form. Completed becomes 'Yes' or an
    ''' empty string.
    ''' </summary>
    Private strField() As String = {"tblProjectMilestone.ProjectMilestoneId", "tblProjectMilestone.ID", "LEFT(CONVERT(VARCHAR,tblProjectMilestone.MilestoneDate, 107), 12) as MilestoneDate", "tblProjectMilestone.MilestoneDescription", "tblProjectMilestone.Comments", "iif(tblProjectMilestone.Completed=1,'Yes','') as Completed", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns without the ProjectMilestoneId key, so exported files carry no GUID column.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblProjectMilestone.ID", "LEFT(CONVERT(VARCHAR,tblProjectMilestone.MilestoneDate, 107), 12) as MilestoneDate", "tblProjectMilestone.MilestoneDescription", "tblProjectMilestone.Comments", "iif(tblProjectMilestone.Completed=1,'Yes','') as Completed", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The outer join keeps milestones with no matching status, and their StatusName is null.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblProjectMilestone.StatusId = tblStatus.StatusId"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.End stops the request here, so nothing below runs without a session.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strProjectId = Request.QueryString("ProjectId")
        If String.IsNullOrEmpty(strProjectId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        Try
            objProject = objProjects.GetById(strProjectId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Compares GUIDs, so a project from another account ends the request even when the
        ' ProjectId is a valid one.
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If


        ' Runs on postbacks too, because the headers are set from objProject, which is reloaded on
        ' every request.
        LoadTag()

        ' Registered on every request so that the client-side table setup runs again after each
        ' partial or full render.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Later postbacks depend on view state to keep the grid rows and the status list, because
        ' neither is rebound here.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag = Me.Page.FindControl("tagNavigation")
            tagNavigation.AddLink("Project", "Project.aspx")
            tagNavigation.AddLink("Project Milestone", "ProjectMilestone.aspx?ProjectId=" & strProjectId)
            Dim tagMenu As MenuTag = Me.Page.FindControl("tagMenu")
            tagMenu.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
            tagMenu.strMenuItem = "Project"
            DataGrid()
            FillStatusRadioList()
        End If
        ' Runs on every Load. Change events fire after Load, so txtID_TextChanged can still show
        ' the label again during the same postback.
        LabID.Visible = False
    End Sub

    ''' <summary>
    ''' Must run after objProject is loaded, because every header string includes the project name.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = Me.Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = Me.Page.FindControl("tagHeader")
        tagHeader.strHeader = objProject.ProjectName & " - Milestones"
        Dim tagFormA As FormTagA = Me.Page.FindControl("tagFormA")
        tagFormA.strHeader = objProject.ProjectName & " - Milestone"
        Dim tagFormC As FormTagC = Me.Page.FindControl("tagFormC")
        tagFormC.strHeader = objProject.ProjectName & " - Milestones"
    End Sub

    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList
        Try
            arrStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch exception As Exception
            Session("ses_objException") = exception
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Selects the first status for the initial form. ClearValue later selects index 1 instead.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Does a linear scan that compares the status GUID text with each item value. The first match
    ''' is selected. With no match, the current selection stays, so the form can show a stale
    ''' status.
    ''' </summary>
    Private Sub SetValuesStatus(strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebinds the unfiltered and unsorted list. The stored sort expression is ignored, so after
    ''' any save the grid shows the fetch order until the user sorts again.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjectMilestones.GetProjectMilestoneDataTable(True, "", 0, #1/1/1900#, "", "", False, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch exception As Exception
            Session("ses_objException") = exception
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' Zero rows still bind an empty grid. The label tells the user why it is blank.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Project Milestone found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinds through BindGrid() so the stored sort carries over. The search box is cleared and no
    ''' filter is applied, so paging always shows the full list.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub


    ''' <summary>
    ''' The key saved in IDExpr is what later switches GetValuse, imgupdate_Click and
    ''' imgDelete_Click to edit mode.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Toggles the direction only when the same column is clicked again. For example, clicking
    ''' MilestoneDate gives " ASC", clicking it again gives " DESC", and clicking StatusName after
    ''' that resets to " ASC". The leading space is needed because BindGrid adds the direction
    ''' straight after the column name.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Me.ViewState("sortExprType") IsNot Nothing Then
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
    ''' Refetches the rows and wraps them in a new DataView sorted by the stored expression. With no
    ''' stored sort, it falls back to the table's default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objProjectMilestones.GetProjectMilestoneDataTable(True, "", 0, #1/1/1900#, "", "", False, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)

        Catch exception As Exception
            Session("ses_objException") = exception
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Me.ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function


    ''' <summary>
    ''' Returns a filtered view. Its sort is cleared, so search results come back unsorted even if a
    ''' sort was stored.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objProjectMilestones.GetProjectMilestoneDataTable(True, "", 0, #1/1/1900#, "", "", False, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)

        Catch exception As Exception
            Session("ses_objException") = exception
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        Dim strStringToCheck As String = strSearch
        ' Keeps only the digits to build an ID to match, so "ab1c2" gives 12. Text with no digits,
        ' or too many digits for an Integer, makes TryParse fail and leaves iNum at 0.
        Dim objAlphaPattern As New System.Text.RegularExpressions.Regex("[^0-9]")
        strStringToCheck = objAlphaPattern.Replace(strStringToCheck, "")
        Dim iNum As Integer
        Integer.TryParse(strStringToCheck, iNum)
        ' Wraps [, ], * and % in brackets so the DataView LIKE treats them as literal characters,
        ' and doubles single quotes. For example, "50%" becomes "50[%]" and "it's" becomes
        ' "it''s".
        Dim strFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]*%]", "[$0]").Replace("'", "''")
        ' A row matches when any of the five text columns contains the search text, or when its ID
        ' equals the number pulled from the digits.
        dv.RowFilter = "MilestoneDescription LIKE '%" & strFilter & "%' Or Comments LIKE '%" & strFilter & "%' Or MilestoneDate LIKE '%" & strFilter & "%' Or  StatusName LIKE '%" & strFilter & "%' Or  Completed LIKE '%" & strFilter & "%' Or  ID in (" & iNum & ")"

        Return dv
    End Function


    ''' <summary>
    ''' Returns the form to add mode. Clearing IDExpr makes the next GetValuse build a new record,
    ''' and the buttons switch from update and delete to save.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtMilestoneDate.Text = ""
        txtMilestoneDescription.Text = ""
        txtComments.Text = ""
        chkCompleted.Checked = False
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads the milestone by key and switches the form to edit mode. An ID of 0 and the fixed
    ''' early date are both shown as empty boxes, which mirrors how GetValuse stores empty boxes.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProjectMilestone = objProjectMilestones.GetById(strID)
        Catch exception As Exception
            Session("ses_objException") = exception
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtID.Text = IIf(objProjectMilestone.ID = 0, "", objProjectMilestone.ID)
        txtMilestoneDate.Text = IIf(objProjectMilestone.MilestoneDate = #1/1/1900#, "", objProjectMilestone.MilestoneDate.ToShortDateString)
        txtMilestoneDescription.Text = objProjectMilestone.MilestoneDescription.ToString
        txtComments.Text = objProjectMilestone.Comments.ToString
        chkCompleted.Checked = objProjectMilestone.Completed
        SetValuesStatus(objProjectMilestone.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The description is JavaScript-encoded so quotes in it cannot end the confirm string
        ' early.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ProjectMilestone named " & HttpUtility.JavaScriptStringEncode(objProjectMilestone.MilestoneDescription) & " ?')"
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty box shows the full list with the stored sort. Any other text goes through the
        ' search filter, which drops the sort.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        ' VB compares a string with Nothing as an empty string, so an empty FromProject value also
        ' goes to EmployeeProject.aspx.
        If Request.QueryString("FromProject") = Nothing Then
            Response.Redirect("EmployeeProject.aspx")
        Else
            Response.Redirect("Project.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Reloads the stored record first, so fields not on the form keep their saved values.
    ''' GetValuse then takes the edit branch because IDExpr is set. With no selection, the click
    ''' does nothing.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                objProjectMilestone = objProjectMilestones.GetById(Me.ViewState("IDExpr").ToString)
            Catch exception As Exception
                Session("ses_objException") = exception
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
    ''' The suggested ID is IDCheck's result plus one, so a result of 7 shows 8. The user can still
    ''' change it before saving.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ClearValue()
        Dim iIDCount As Integer
        iIDCount = objProjectMilestones.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = iIDCount.ToString
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Does not remove the row. It applies a fixed status GUID through SetStatusGUID and saves the
    ''' object that call returns.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgDelete.Click
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                objProjectMilestone = objProjectMilestones.SetStatusGUID(Me.ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch exception As Exception
                Session("ses_objException") = exception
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
    ''' Reached only in add mode, because SetValue hides this button. After saving, a local "Re"
    ''' value such as "Foo" redirects to Foo.aspx with the ProjectId URL-encoded.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
        Dim RedirectBackTo As String = ""
        RedirectBackTo = Request.QueryString("Re")
        If RedirectBackTo <> vbNullString AndAlso IsLocalPath(RedirectBackTo) Then
            Response.Redirect(RedirectBackTo & ".aspx?ProjectId=" & HttpUtility.UrlEncode(Request.QueryString("ProjectId").ToString))
        End If
    End Sub

    ''' <summary>
    ''' Rejects values starting with "//", "/\" or "\", and any value with a colon, such as one with
    ''' a scheme. What is left must also be a well-formed relative URI.
    ''' </summary>
    Private Function IsLocalPath(ByVal strPath As String) As Boolean
        If strPath.StartsWith("//") OrElse strPath.StartsWith("/\") OrElse strPath.StartsWith("\") Then
            Return False
        End If
        Return Not strPath.Contains(":") AndAlso Uri.IsWellFormedUriString(strPath, UriKind.Relative)
    End Function

    ''' <summary>
    ''' Unlike imgSave, this leaves the form open in add mode with the next suggested ID, so the
    ''' user can enter several milestones in a row.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        Dim iIDCount As Integer
        iIDCount = objProjectMilestones.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = iIDCount.ToString
        DataGrid()
    End Sub

    ''' <summary>
    ''' The branch depends only on IDExpr. Edit mode keeps the creation fields and sets the
    ''' modification fields. Add mode sets the status, status change date, creator and creation
    ''' date. Both branches then copy the form fields.
    ''' </summary>
    Private Sub GetValuse(Optional bEdit As Boolean = False)
        If Me.ViewState("IDExpr") IsNot Nothing Then
            objProjectMilestone.ProjectMilestoneId = New Guid(Me.ViewState("IDExpr").ToString)
            ' When the status changed, objProjectMilestone is replaced by the object SetStatusGUID
            ' returns. The lines after this then set the form fields on that returned object.
            If objProjectMilestone.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objProjectMilestone = objProjectMilestones.SetStatusGUID(Me.ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Converts the server's local time into the employee's time zone.
            ' FindSystemTimeZoneById throws if the stored zone id is unknown.
            objProjectMilestone.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById((Session("ses_objEmployee").Timezone.TimeZoneValue)))
            objProjectMilestone.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objProjectMilestone.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProjectMilestone.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById((Session("ses_objEmployee").Timezone.TimeZoneValue)))
            objProjectMilestone.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objProjectMilestone.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById((Session("ses_objEmployee").Timezone.TimeZoneValue)))
        End If
        objProjectMilestone.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' An empty box becomes 0. Any other text is converted to Integer by VB, so non-numeric
        ' text throws an InvalidCastException.
        objProjectMilestone.ID = IIf(txtID.Text = "", 0, txtID.Text)
        ' An empty box stores the same fixed early date that SetValue shows as empty. Other text
        ' is converted to a Date using the current culture.
        objProjectMilestone.MilestoneDate = IIf(txtMilestoneDate.Text = "", #1/1/1900#, txtMilestoneDate.Text)
        objProjectMilestone.MilestoneDescription = txtMilestoneDescription.Text.ToString
        objProjectMilestone.Comments = txtComments.Text.ToString
        objProjectMilestone.Completed = chkCompleted.Checked
        objProjectMilestone.ProjectId = New Guid(strProjectId)
    End Sub

    Private Sub SaveValues()
        Try
            ' Only TSException is caught here, so any other exception from Save rises to the page.
            objProjectMilestones.Save(objProjectMilestone, False, True)
        Catch exception As TSException
            Session("ses_objException") = exception
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    '================================================================================

    'Select values of DropDownList
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        ' An empty list leaves tempGuid at its default, so the function returns Guid.Empty instead
        ' of reading a selection.
        Dim tempGuid As Guid
        If dd.Items.Count > 0 Then
            tempGuid = New Guid(dd.SelectedItem.Value)
        End If
        Return tempGuid
    End Function
    '================================================================================

    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        ' Writes the grid as HTML table markup under a Word content type. Response.End stops the
        ' page, so the normal page markup does not follow the table.
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objProjectMilestones.GetProjectMilestoneDataTable(True, "", 0, #1/1/1900#, "", "", False, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch exception As Exception
                    Session("ses_objException") = exception
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub


    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        ' Same steps as the Word export, with an Excel content type and an .xls file name.
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objProjectMilestones.GetProjectMilestoneDataTable(True, "", 0, #1/1/1900#, "", "", False, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch exception As Exception
                    Session("ses_objException") = exception
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        ' Renders the same HTML table, then HTMLWorker parses it into an A4 document with a
        ' 10-point margin on the left, right and top and none at the bottom.
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objProjectMilestones.GetProjectMilestoneDataTable(True, "", 0, #1/1/1900#, "", "", False, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch exception As Exception
                    Session("ses_objException") = exception
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached to the output stream before Open. Close then
                ' completes the PDF in the response.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV text by hand. Column names are written unquoted, and each one, like each
    ''' value, is followed by a comma, so every line ends with a trailing comma before the CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtbl As New DataTable()
        Dim sb As New System.Text.StringBuilder()

        Try
            dtbl = objProjectMilestones.GetProjectMilestoneDataTable(True, "", 0, #1/1/1900#, "", "", False, strProjectId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
        Catch exception As Exception
            Session("ses_objException") = exception
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To dtbl.Columns.Count - 1
            sb.Append(dtbl.Columns(i).ColumnName & ",")
        Next

        sb.Append(vbCr & vbLf)

        For j As Integer = 0 To dtbl.Rows.Count - 1
            For k As Integer = 0 To dtbl.Columns.Count - 1
                ' Each value is quoted with inner quotes doubled, so He said "hi" is written as
                ' "He said ""hi""", with its comma after it.
                sb.Append("""" & dtbl.Rows(j)(k).ToString().Replace("""", """""") & """" & ",")
            Next
            sb.Append(vbCr & vbLf)
        Next

        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only if the markup's OnTextChanged names it.
    ''' An empty or non-numeric box hides the label.
    ''' </summary>
    Protected Sub txtID_TextChanged(sender As Object, e As EventArgs)
        Dim intID As Integer
        ' The label is shown only when the box parses as an Integer and IDCheck returns True for
        ' that number in this account and project.
        If Integer.TryParse(txtID.Text.ToString, intID) AndAlso objProjectMilestones.IDCheck(intID, Session("ses_objEmployee").AccountId.ToString, strProjectId) = True Then
            LabID.Visible = True
        Else
            LabID.Visible = False
        End If
    End Sub
End Class
