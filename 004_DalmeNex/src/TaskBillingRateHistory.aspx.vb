Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web
Imports System.Web.Mail
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS

Partial Class TaskBillingRateHistory
    Inherits System.Web.UI.Page

    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' The task billing rate history record being shown or edited. SetValue, imgupdate_Click and
    ''' imgDelete_Click replace it with a loaded record. GetValuse fills it from the form and
    ''' SaveValues writes it. Page fields are rebuilt on every request, so a plain save starts from
    ''' a fresh instance.
    ''' </summary>
    Dim objTaskBillingRateHistory As New TTS.TaskBillingRateHistory
    Dim objTaskBillingRateHistorys As New TaskBillingRateHistorys
    Dim objTask As New TTS.Task
    Dim objTasks As New Tasks
    ''' <summary>
    ''' Passed to Utilities.GetStatus when the status list is built. Nothing in this page changes it
    ''' from True.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Taken from the query string on each request. It scopes every query, the breadcrumb links,
    ''' the back button and the TaskId written on saved records.
    ''' </summary>
    Dim strTaskId As String = ""
    ''' <summary>
    ''' Refilled by every query in DataGrid and BindGrid. It is not kept between postbacks, so each
    ''' sort, page change or search fetches the rows again.
    ''' </summary>
    Private dt As New System.Data.DataTable
    ''' <summary>
    ''' Columns for the grid, with the record id first. SQL Server CONVERT style 107 gives dates as
    ''' month abbreviation, day and year, and LEFT keeps those 12 characters.
    ''' </summary>
    Dim strField() As String = {"tblTaskBillingRateHistory.TaskBillingRateHistoryId", "tblTaskBillingRateHistory.BillingRate", "tblTaskBillingRateHistory.EmployeeRate", "  LEFT(CONVERT(VARCHAR,tblTaskBillingRateHistory.StartDate, 107), 12) as StartDate", "  LEFT(CONVERT(VARCHAR,tblTaskBillingRateHistory.EnadDate, 107), 12) as EnadDate", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The same columns without the id, used by the export buttons so exported files carry no
    ''' record id.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblTaskBillingRateHistory.BillingRate", "tblTaskBillingRateHistory.EmployeeRate", "  LEFT(CONVERT(VARCHAR,tblTaskBillingRateHistory.StartDate, 107), 12) as StartDate", "  LEFT(CONVERT(VARCHAR,tblTaskBillingRateHistory.EnadDate, 107), 12) as EnadDate", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The outer join keeps rows whose StatusId matches no tblStatus row, with StatusName then
    ''' null.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblTaskBillingRateHistory.StatusId = tblStatus.StatusId"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A request with no session object type is sent to the login page before anything else
        ' runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Every later step depends on this task id. When it is missing, the request ends with a
        ' plain message.
        strTaskId = Request.QueryString("TaskId")

        If strTaskId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' The task must belong to the logged-in employee's account. Otherwise the response ends
        ' here, before any data is bound.
        objTask = objTasks.GetById(strTaskId)
        If objTask.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Runs on every request, after objTask is loaded, because all three headers are built from
        ' the task name.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' The account's preferences are read on every request, but their page size is applied to
        ' the grid only on the first load.
        GeneralPreferences = CType(GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString), GeneralPreferences)

        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize().Size
            ' Breadcrumb trail: the project list, then the task list of this task's project, then
            ' this page.
            Dim tagNavigation As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavigation
                .AddLink("Project", "Project.aspx")
                .AddLink("Task", "Task.aspx?ProjectId=" + objTask.ProjectId.ToString())
                .AddLink("Task Rate", "TaskBillingRateHistory.aspx?TaskId=" + strTaskId)
            End With
            Dim tagMenu As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            tagMenu.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
            tagMenu.strMenuItem = "Project"

            ' The grid and status list are bound only on the first load. Postbacks rely on the
            ' handlers below to rebind.
            DataGrid()
            FillStatusRadioList()
        End If
    End Sub

    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = objTask.TaskName + " - Billing Rate History"

        Dim tagFormA As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        tagFormA.strHeader = objTask.TaskName + " - Billing Rate History"

        Dim tagFormC As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = objTask.TaskName + " - Billing Rate History"
    End Sub

#Region "CRUD"
    ''' <summary>
    ''' Fills the status radio list from Utilities.GetStatus, using StatusId as each item's value
    ''' and Name as its text. A failure stores the exception in session and redirects to the error
    ''' page.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim tblStatus As New ArrayList

        Try
            tblStatus = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")

        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = tblStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Selects the radio item whose value equals the given status id. If none matches, the current
    ''' selection stays as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads every history row for this task and binds it without any sort or search. It runs on
    ''' first load and after each save, update or delete, and it shows the no-record label when the
    ''' table is empty.
    ''' </summary>
    Private Sub DataGrid()
        Try
            ' Apart from the account id, the column list, the join and the task id, this call
            ' passes only blanks, zeros and the 1900 placeholder date. The same call appears in
            ' BindGrid and in the exports.
            dt = objTaskBillingRateHistorys.GetTaskBillingRateHistoryDataTable(True, "", Decimal.Zero, Decimal.Zero, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strTaskId)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()

        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Task Billing Rate History found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Moves to the requested page and rebinds through BindGrid(), which keeps any sort. The edit
    ''' form and the search box are cleared, so a search filter is dropped on paging.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Loads the selected row's record into the form and shows the panel. Storing its id in IDExpr
    ''' puts the form in edit mode for GetValuse, imgupdate_Click and imgDelete_Click.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(sender As Object, e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState.Item("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column again toggles the direction, and a new column starts ascending. For
    ''' example, BillingRate then BillingRate gives " ASC" then " DESC", and StartDate next gives "
    ''' ASC". The leading space matters because BindGrid appends this text directly to the column
    ''' name.
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting

        If ViewState.Item("sortExpr") = e.SortExpression Then
            If ViewState.Item("sortExprType") IsNot Nothing Then
                If ViewState.Item("sortExprType") = " DESC" Then
                    ViewState.Item("sortExprType") = " ASC"
                ElseIf ViewState.Item("sortExprType") = " ASC" Then
                    ViewState.Item("sortExprType") = " DESC"
                End If
            End If
        Else
            ViewState.Item("sortExprType") = " ASC"
        End If
        ViewState.Item("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Reloads all rows for the task. It sorts by the stored column and direction when a sort
    ''' exists, and otherwise returns the table's default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView

        Try
            dt = objTaskBillingRateHistorys.GetTaskBillingRateHistoryDataTable(True, "", Decimal.Zero, Decimal.Zero, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strTaskId)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState.Item("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            ' Produces a sort string such as "BillingRate DESC".
            dv.Sort = ViewState.Item("sortExpr") & ViewState.Item("sortExprType")
        Else
            dv = dt.DefaultView
        End If

        Return dv
    End Function

    ''' <summary>
    ''' Reloads all rows and filters them in memory with a DataView RowFilter built from the search
    ''' text. The stored sort is not applied here.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView

        Try
            dt = objTaskBillingRateHistorys.GetTaskBillingRateHistoryDataTable(True, "", Decimal.Zero, Decimal.Zero, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strTaskId)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        ' The digits are pulled out to compare against the ID column. For example, "ab12c3"
        ' becomes 123. When there are no digits or the number is too large, TryParse fails and 0
        ' is used.
        Dim strModifySearch = strSearch
        Dim regex As Regex = New Regex("[^0-9]")
        strModifySearch = regex.Replace(strModifySearch, "")
        Dim iModifySearch As Integer
        Int32.TryParse(strModifySearch, iModifySearch)

        ' Single quotes are doubled to keep the filter's string literal intact. The characters [ ]
        ' * and % are wrapped in brackets so LIKE matches them literally, so "O'Neil" becomes
        ' "O''Neil" and "50%" becomes "50[%]".
        Dim strFilterSearch As String = System.Text.RegularExpressions.Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")

        ' A row passes if any listed column contains the search text or if its ID equals the
        ' number taken from the digits.
        dv.RowFilter = "Name LIKE '%" & strFilterSearch & "%' Or EmailAddress  LIKE '%" & strFilterSearch & "%' Or DepartmentName  LIKE '%" & strFilterSearch & "%' Or LocationName  LIKE '%" & strFilterSearch & "%'  Or StatusName  LIKE '%" & strFilterSearch & "%' Or ID  IN (" & iModifySearch & ")"

        Return dv
    End Function

    ''' <summary>
    ''' Puts the form back into add mode. Clearing IDExpr makes the next GetValuse take the create
    ''' branch, and the buttons are switched so only the save buttons show.
    ''' </summary>
    Private Sub ClearValue()
        txtBillingRate.Text = ""
        txtEmployeeRate.Text = ""
        txtStartDate.Text = ""
        txtEnadDate.Text = ""
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState.Item("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads one record by id and copies it into the form. A zero rate or the 1900 placeholder date
    ''' is shown as a blank box, which mirrors how GetValuse stores blanks. The buttons are then
    ''' switched to edit mode.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objTaskBillingRateHistory = objTaskBillingRateHistorys.GetById(strID)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' For a Decimal, comparing to Nothing compares to 0, so a zero billing rate appears as an
        ' empty box.
        txtBillingRate.Text = IIf(objTaskBillingRateHistory.BillingRate = Nothing, "", objTaskBillingRateHistory.BillingRate)

        txtEmployeeRate.Text = IIf(objTaskBillingRateHistory.EmployeeRate = Nothing, "", objTaskBillingRateHistory.EmployeeRate)

        txtStartDate.Text = IIf(objTaskBillingRateHistory.StartDate = #1/1/1900#, "", objTaskBillingRateHistory.StartDate.ToShortDateString)

        txtEnadDate.Text = IIf(objTaskBillingRateHistory.EnadDate = #1/1/1900#, "", objTaskBillingRateHistory.EnadDate.ToShortDateString)

        SetValuesStatus(objTaskBillingRateHistory.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The browser confirm dialog shows the billing rate. If the user answers Cancel, onclick
        ' returns false and the delete postback does not happen.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete TaskBillingRateHistory named " & objTaskBillingRateHistory.BillingRate & " ?')"
    End Sub

    ''' <summary>
    ''' Non-empty search text goes through the filtering BindGrid overload, and empty text goes
    ''' through the sorted one. The form is reset either way.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString

        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()

        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        ' Returns to the task list of the same project that the breadcrumb links to.
        Response.Redirect("Task.aspx?ProjectId=" + objTask.ProjectId.ToString())
    End Sub

    ''' <summary>
    ''' Works only while a row is selected. It reloads the stored record so fields not on the form
    ''' keep their saved values, overlays the form values, saves, resets the form and rebinds the
    ''' grid.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If ViewState.Item("IDExpr") IsNot Nothing Then
            Try
                objTaskBillingRateHistory = objTaskBillingRateHistorys.GetById(ViewState.Item("IDExpr").ToString)
            Catch Ex As Exception
                Session("ses_objException") = Ex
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

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Does not remove the row. It sets the selected record to the fixed status id through
    ''' SetStatusGUID and saves the returned object, then resets the form and rebinds.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If ViewState.Item("IDExpr") IsNot Nothing Then
            Try
                objTaskBillingRateHistory = objTaskBillingRateHistorys.SetStatusGUID(ViewState.Item("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch Ex As Exception
                Session("ses_objException") = Ex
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
    ''' Called after btnAdd_Click has cleared IDExpr, so GetValuse fills a new record. The panel is
    ''' then hidden.
    ''' </summary>
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Same as imgSave_Click, but the panel stays open so another rate can be entered straight
    ''' away.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    ''' <summary>
    ''' IDExpr decides the branch: an edit keeps the id and records the modifier, and a create
    ''' records the status, creator and creation time. Both branches then copy account, rates, dates
    ''' and task id. A blank rate becomes 0 and a blank date becomes the 1900 placeholder. Text that
    ''' CDec or CDate cannot parse raises an exception.
    ''' </summary>
    Private Sub GetValuse(Optional bEdit As Boolean = False)
        If ViewState.Item("IDExpr") IsNot Nothing Then
            objTaskBillingRateHistory.TaskBillingRateHistoryId = New Guid(ViewState.Item("IDExpr").ToString)
            ' When the status changed, the object is replaced by what SetStatusGUID returns. The
            ' modification fields and form values are set after this replacement, so they are not
            ' lost.
            If objTaskBillingRateHistory.StatusId <> (New Guid(radStatus.SelectedItem.Value)) Then
                objTaskBillingRateHistory = objTaskBillingRateHistorys.SetStatusGUID(ViewState.Item("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            objTaskBillingRateHistory.ModificationDate = Now
            objTaskBillingRateHistory.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objTaskBillingRateHistory.StatusId = New Guid(radStatus.SelectedItem.Value)
            objTaskBillingRateHistory.StatusChangeDate = Now
            objTaskBillingRateHistory.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objTaskBillingRateHistory.CreationDate = Now
        End If

        objTaskBillingRateHistory.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objTaskBillingRateHistory.BillingRate = CDec(IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text))
        objTaskBillingRateHistory.EmployeeRate = CDec(IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text))
        objTaskBillingRateHistory.StartDate = CDate(IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text))
        objTaskBillingRateHistory.EnadDate = CDate(IIf(txtEnadDate.Text = "", #1/1/1900#, txtEnadDate.Text))
        objTaskBillingRateHistory.TaskId = New Guid(strTaskId)
    End Sub

    ''' <summary>
    ''' Writes the current record. Only TSException is sent to the error page, and any other
    ''' exception propagates out of the handler.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objTaskBillingRateHistorys.Save(objTaskBillingRateHistory, False, True)
        Catch Ex As TSException
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the selected item's value as a Guid when the list has items.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As System.Web.UI.WebControls.DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If

    End Function

#End Region

#Region "Word,Excel,PDF,png Reports"
    ''' <summary>
    ''' Renders the task's rows through a new DataGrid into HTML and sends it as a .doc attachment.
    ''' resp.End stops the normal page output from being added.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/vnd.ms-word "
        resp.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter
            Using htw As New HtmlTextWriter(sw)
                Dim dgExport As New System.Web.UI.WebControls.DataGrid

                Try
                    dgExport.DataSource = objTaskBillingRateHistorys.GetTaskBillingRateHistoryDataTable(True, "", Decimal.Zero, Decimal.Zero, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strTaskId)
                Catch Ex As Exception
                    Session("ses_objException") = Ex
                    resp.Redirect("ErrorPage.aspx")
                End Try

                dgExport.DataBind()
                dgExport.RenderControl(htw)

                resp.Write(sw.ToString())
                resp.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, sent with the Excel content type and an .xls file
    ''' name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/vnd.ms-excel"
        resp.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter
            Using htw As New HtmlTextWriter(sw)
                Dim dgExport As New System.Web.UI.WebControls.DataGrid

                Try
                    dgExport.DataSource = objTaskBillingRateHistorys.GetTaskBillingRateHistoryDataTable(True, "", Decimal.Zero, Decimal.Zero, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strTaskId)
                Catch Ex As Exception
                    Session("ses_objException") = Ex
                    resp.Redirect("ErrorPage.aspx")
                End Try

                dgExport.DataBind()
                dgExport.RenderControl(htw)

                resp.Write(sw.ToString())
                resp.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the rows to HTML, then iTextSharp's HTMLWorker parses that HTML into an A4 document
    ''' written straight to the response stream. PdfWriter.GetInstance must attach to the document
    ''' before doc.Open, and doc.Close finishes the PDF before the response ends.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/pdf"
        resp.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter
            Using htw As New HtmlTextWriter(sw)
                Dim dgExport As New System.Web.UI.WebControls.DataGrid

                Try
                    dgExport.DataSource = objTaskBillingRateHistorys.GetTaskBillingRateHistoryDataTable(True, "", Decimal.Zero, Decimal.Zero, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strTaskId)
                Catch Ex As Exception
                    Session("ses_objException") = Ex
                    resp.Redirect("ErrorPage.aspx")
                End Try

                dgExport.DataBind()
                dgExport.RenderControl(htw)

                Dim sr As New StringReader(sw.ToString)
                Dim doc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10, 10, 10, 0)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(doc)
                iTextSharp.text.pdf.PdfWriter.GetInstance(doc, resp.OutputStream)
                doc.Open()
                htmlparser.Parse(sr)
                doc.Close()
                resp.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a CSV file with a header of column names and then one line per row. Each value is
    ''' quoted with inner quotes doubled, so He said "hi" becomes "He said ""hi""". Every field is
    ''' followed by a comma, and lines end with CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' A local table that hides the page-level dt, so this export leaves the grid's data
        ' untouched.
        Dim dt As New DataTable
        Dim sb As New System.Text.StringBuilder

        Try
            dt = objTaskBillingRateHistorys.GetTaskBillingRateHistoryDataTable(True, "", Decimal.Zero, Decimal.Zero, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strTaskId)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(i).ColumnName + ","c)
        Next
        sb.Append(vbCr & vbLf)
        For j As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                sb.Append("""" & dt.Rows(j)(k).ToString().Replace("""", """""") & """,")
            Next
            sb.Append(vbCr & vbLf)
        Next

        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub
#End Region
End Class
