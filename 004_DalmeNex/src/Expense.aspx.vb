' Expense setup page: lists the current account's expenses in a paged, sortable, searchable grid,
' edits one record in a form panel, and exports the full list as Word, Excel, PDF or CSV. Rows
' come from objExpenses.GetExpenseDataTable into a DataTable and pass through a DataView for
' sorting or filtering before binding to Grd. Selecting a row loads that record into the form and
' stores its key in ViewState("IDExpr"). That key switches GetValuse, update and delete between
' add mode and edit mode, and ClearValue removes it. Sort state also lives in ViewState, while
' objExpense and dt start fresh on every request, and Session must hold ses_object_type and
' ses_objEmployee, whose AccountId scopes every query.
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS



Partial Public Class Expense
    Inherits System.Web.UI.Page

    ' Object Declaration
    Private GeneralPreferences As New GeneralPreferences
    ''' <summary>
    ''' Loader used in Page_Load to replace GeneralPreferences with the account's stored preferences
    ''' on every request.
    ''' </summary>
    Private GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Record being created or edited; handlers may replace it with the object returned by GetById
    ''' or SetStatusGUID before GetValuse fills it and SaveValues stores it.
    ''' </summary>
    Dim objExpense As New TTS.Expense
    Dim objExpenses As New Expenses
    ''' <summary>
    ''' Passed to Utilities.GetStatus when the status radio list is filled.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Holds the most recent fetch; DataGrid and both BindGrid overloads overwrite it.
    ''' </summary>
    Dim dt As New DataTable

    ''' <summary>
    ''' Grid columns. The aliases ExpenseTypeName, StatusName and Billable are the names the
    ''' RowFilter in BindGrid(strSearch) refers to. The SQL iif shows Billable 1 as 'Yes' and any
    ''' other value as 'No'.
    ''' </summary>
    Dim strField() As String = {"tblExpense.ExpenseId", "tblExpense.ID", "tblExpense.Name", "tblExpenseType.Name as ExpenseTypeName", "tblExpense.DefaultExpenseRate", " iif(tblExpense.Billable = 1,'Yes','No') as Billable", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns without ExpenseId, used only by the exports so the files leave out the key
    ''' column.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblExpense.ID", "tblExpense.Name", "tblExpenseType.Name as ExpenseTypeName", "tblExpense.DefaultExpenseRate", " iif(tblExpense.Billable = 1,'Yes','No') as Billable", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Left outer joins keep expenses that have no matching type or status; those name columns then
    ''' come back null.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblExpenseType on tblExpense.ExpenseTypeId = tblExpenseType.ExpenseTypeId", " LEFT OUTER JOIN tblStatus on tblExpense.StatusId = tblStatus.StatusId"}

#Region " Web Form Designer Generated Code "
    'Page Load Event: Fired when the page is loaded
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without ses_object_type the visitor is sent to Login.aspx, and Response.End stops the
        ' rest of the page from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Header tags and preferences are set on every request, postbacks included; grid setup and
        ' list filling below run only on first load because view state carries them across
        ' postbacks.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = Me.GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        If Not IsPostBack Then
            ' Page size is applied once; the grid keeps it in view state afterwards.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim menuSetting As MenuTag
            Dim tagNav As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            tagNav.AddLink("Expense", "Expense.aspx")
            menuSetting = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            menuSetting.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            menuSetting.strMenuItem = "Expense Setup"
            menuSetting.strMenuSub = "Expense"

            ' Loads the unsorted grid first, then the status and expense type lists that the edit
            ' form needs.
            DataGrid()
            FillStatusRadioList()
            Call ExpenseTypeDropDown()
        End If
        ' LabID is hidden again on every request, whatever a handler did to it.
        LabID.Visible = False
    End Sub

    ''' <summary>
    ''' Finds each layout control by its id and sets its header text. DirectCast throws if a control
    ''' has another type, and a missing control makes the member access fail.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim header As HeaderTag

        header = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        header.strHeader = "Expenses"

        Dim form1 As FormTagA
        form1 = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        form1.strHeader = "Expense"

        Dim form3 As FormTagC
        form3 = DirectCast(Page.FindControl("tagFormC"), FormTagC)
        form3.strHeader = "Expenses"

    End Sub

    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim vaStatus As ArrayList = New ArrayList

        Try
            ' On failure the redirect ends the request, so the binding below runs only with a
            ' fetched list.
            vaStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")

        End Try


        radStatus.DataSource = vaStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Preselects the first status so a new record always has a status value.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Scans the radio items for a value equal to the given status id; if none matches, the current
    ''' selection stays.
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
    ''' Fills the expense type drop-down with the current account's types, value ExpenseTypeId and
    ''' text Name.
    ''' </summary>
    Private Sub ExpenseTypeDropDown()
        Dim objExpenseType As New TTS.ExpenseType
        Dim objExpenseTypes As New ExpenseTypes
        Dim vaExpenseTypes As New ArrayList
        Try
            vaExpenseTypes = objExpenseTypes.GetExpenseTypes(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")

        End Try

        ddExpenseType.DataSource = vaExpenseTypes
        ddExpenseType.DataValueField = "ExpenseTypeId"
        ddExpenseType.DataTextField = "Name"
        ddExpenseType.DataBind()
    End Sub
    ''' <summary>
    ''' Acts only after a record has been loaded, marked by a non-empty ExpenseId, and selects the
    ''' item whose value equals its ExpenseTypeId.
    ''' </summary>
    Private Sub SetExpenseTypeDropdown()
        If objExpense.ExpenseId <> Guid.Empty Then
            Dim i As Integer = 0
            For i = 0 To ddExpenseType.Items.Count - 1
                If objExpense.ExpenseTypeId.ToString = ddExpenseType.Items(i).Value Then
                    ddExpenseType.SelectedIndex = i
                    ddExpenseType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Rebinds the full list in default order, without sort or search, and shows a message when it
    ''' is empty. The save and delete handlers call it.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objExpenses.GetExpenseDataTable(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", _
                                                 "", "", strField, strJoin)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()

        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            ' Text contains markup, so the label renders a line break before the message.
            lblNoRecordMessage.Text = "<br/>(No Expense found)"

        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    'Show grid record per page.
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        ' BindGrid() keeps the stored sort but drops any search filter, so paging a filtered list
        ' shows the full list.
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging

        ' The data key of the clicked row loads the record into the form.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ' A key in IDExpr puts the form into edit mode for GetValuse, update and delete.
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""

    End Sub

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column again flips the direction; a new column starts at " ASC". For
        ' example, Name then Name gives "Name ASC" and then "Name DESC". The leading space lets
        ' the direction append straight onto the column name.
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
    ''' Refetches the list and applies the stored sort. When no sort is stored, the table's default
    ''' view keeps the fetched order.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objExpenses.GetExpenseDataTable(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", _
                                                 "", "", strField, strJoin)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            ' With sortExpr "Name" and sortExprType " DESC", the sort string is "Name DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Refetches the list and filters it on a text match over the name, status, type and Billable
    ''' columns, or on a numeric match over ID and DefaultExpenseRate.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objExpenses.GetExpenseDataTable(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", _
                                                 "", "", strField, strJoin)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        Dim strLikeSearch As String = strSearch
        Dim regNonNumeric As New Regex("[^0-9]")
        ' Keeps only the digits, so "Trip 42" becomes "42" and matches ID 42 or a rate of 42.
        strLikeSearch = regNonNumeric.Replace(strLikeSearch, "")
        Dim strNumericSearch As Integer
        ' With no digits, or more digits than fit an Integer, TryParse leaves 0, so rows with ID 0
        ' or rate 0 also match.
        Int32.TryParse(strLikeSearch, strNumericSearch)
        ' Wraps [, ], * and % in brackets so LIKE treats them as literal, and doubles single
        ' quotes. For example, "50%" becomes "50[%]" and "O'Neil" becomes "O''Neil".
        Dim strFilterSearch As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        dv.RowFilter = "Name LIKE '%" & strFilterSearch & "%' Or StatusName LIKE '%" & strFilterSearch _
        & "%' Or ExpenseTypeName Like'%" & strFilterSearch & "%' Or Billable Like'%" & strFilterSearch & "%' Or DefaultExpenseRate in (" & strNumericSearch & ") Or ID in (" & strNumericSearch & ")"

        Return dv
    End Function


    ''' <summary>
    ''' Puts the form back into add mode: blank fields, no grid selection, no IDExpr key, Save and
    ''' Save More shown, Delete and Update hidden.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtName.Text = ""
        ddExpenseType.SelectedIndex = -1
        txtDefaultExpenseRate.Text = ""
        chkDisabledEditingOfRate.Checked = False
        chkBillable.Checked = False
        ' Selects the second status item, unlike FillStatusRadioList, which selects the first.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub
    ''' <summary>
    ''' Loads the record by key into objExpense, copies it into the form and switches the buttons to
    ''' edit mode.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objExpense = objExpenses.GetById(strID)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' An ID of 0 and, below, a rate of 0 are shown as empty boxes; GetValuse turns empty boxes
        ' back into 0.
        txtID.Text = IIf(objExpense.ID = 0, "", objExpense.ID)
        txtName.Text = objExpense.Name.ToString
        Call SetExpenseTypeDropdown()

        txtDefaultExpenseRate.Text = IIf(objExpense.DefaultExpenseRate = 0, "", objExpense.DefaultExpenseRate)
        chkDisabledEditingOfRate.Checked = objExpense.DisabledEditingOfRate
        chkBillable.Checked = objExpense.Billable
        Call SetValuesStatus(objExpense.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The name is JavaScript-encoded so quotes in it cannot break the confirm string.
        ' Answering Cancel returns false and stops the postback.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Expense named " & HttpUtility.JavaScriptStringEncode(objExpense.Name) & " ?')"

    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' Empty search text falls back to the full list with the stored sort.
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
    ''' Does nothing unless a record is selected.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") Is Nothing Then Exit Sub

        Try
            ' Reloads the stored record so fields the form does not show keep their saved values
            ' when GetValuse overwrites the rest.
            objExpense = objExpenses.GetById(ViewState("IDExpr").ToString)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' GetValuse has to run before ClearValue, because ClearValue removes the IDExpr key that
        ' selects the edit path.
        GetValuse(True)
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Opens an empty form with a proposed ID.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        ' Proposes one more than IDCheck returns for the account; for example, 17 gives 18.
        Dim pID As Integer = objExpenses.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = pID.ToString
        upAddIn.Visible = True
    End Sub

    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        ' Does nothing unless a record is selected.
        If ViewState("IDExpr") Is Nothing Then Exit Sub

        Try
            ' The record is not removed: SetStatusGUID returns the record with this fixed status
            ' id, and SaveValues stores it.
            objExpense = objExpenses.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub
    ''' <summary>
    ''' In add mode IDExpr is empty, so GetValuse takes the creation path on the fresh objExpense of
    ''' this request.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Saves like Save, but leaves the panel open and proposes the next ID for another entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        Dim pID As Integer = objExpenses.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = pID.ToString
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form into objExpense. With an IDExpr key it stamps modification data; without one
    ''' it stamps creation data and the chosen status.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)


        If Not ViewState("IDExpr") Is Nothing Then
            objExpense.ExpenseId = New Guid(ViewState("IDExpr").ToString)
            ' A changed status goes through SetStatusGUID, whose returned object replaces
            ' objExpense, so every field below is set on that returned object.
            If objExpense.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objExpense = objExpenses.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            ' Timestamps use the server clock converted to the employee's time zone id;
            ' FindSystemTimeZoneById throws if that id is unknown.
            objExpense.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objExpense.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objExpense.StatusId = New Guid(radStatus.SelectedItem.Value)
            objExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objExpense.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objExpense.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

        End If
        objExpense.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' Empty text becomes 0; any other text is converted implicitly, so it has to be numeric.
        ' The rate below follows the same rule.
        objExpense.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objExpense.Name = txtName.Text.ToString
        objExpense.ExpenseTypeId = DropDownValue(ddExpenseType)
        objExpense.DefaultExpenseRate = IIf(txtDefaultExpenseRate.Text = "", 0, txtDefaultExpenseRate.Text)
        objExpense.DisabledEditingOfRate = chkDisabledEditingOfRate.Checked
        objExpense.Billable = chkBillable.Checked
    End Sub

    ''' <summary>
    ''' Stores objExpense. Only TSException goes to the error page; any other exception propagates.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objExpenses.Save(objExpense, False, True)
        Catch Ex As TSException
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected item's value as a Guid, or Guid.Empty when the list has no items.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim objGuid As Guid
        If dd.Items.Count > 0 Then
            objGuid = New Guid(dd.SelectedItem.Value)
        End If
        Return objGuid
    End Function

    ''' <summary>
    ''' Exports every record, not just the current page, as an HTML table served with a Word content
    ''' type.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        ' An empty Charset omits the charset part of the Content-Type header.
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        'sets File name
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        ' A fresh DataGrid renders the rows to a string without using the page's grid, so paging
        ' and sorting do not affect the export.
        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim grdExport As New System.Web.UI.WebControls.DataGrid()
                'gets all records
                Try
                    grdExport.DataSource = objExpenses.GetExpenseDataTable(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", _
                                                                     "", "", strFieldWithoutId, strJoin)
                Catch Ex As Exception
                    Session("ses_objException") = Ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                grdExport.DataBind()
                grdExport.RenderControl(hw)


                objResponse.Write(sw.ToString())
                ' Ending the response stops the page's own HTML from being appended to the file.
                objResponse.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Same as the Word export, but served with an Excel content type and an .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim grdExport As New System.Web.UI.WebControls.DataGrid()
                Try
                    grdExport.DataSource = objExpenses.GetExpenseDataTable(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", _
                                                                     "", "", strFieldWithoutId, strJoin)
                Catch Ex As Exception
                    Session("ses_objException") = Ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                grdExport.DataBind()
                grdExport.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML table and turns it into a PDF streamed straight to the response.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                'To Export all pages
                Dim grdExport As New System.Web.UI.WebControls.DataGrid()
                Try
                    grdExport.DataSource = objExpenses.GetExpenseDataTable(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", _
                                                                     "", "", strFieldWithoutId, strJoin)
                Catch Ex As Exception
                    Session("ses_objException") = Ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                grdExport.DataBind()
                grdExport.RenderControl(hw)
                Dim sr As New System.IO.StringReader(sw.ToString())
                ' A4 pages with margins of 10 points on the left, right and top and none at the
                ' bottom.
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                ' Ties the document to the response stream, so everything parsed into pdfDoc is
                ' written to the client.
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Closing the document completes the PDF before the response ends.
                pdfDoc.Close()

                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds a CSV of every record by hand from the export columns.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        'sets File name
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        'gets records
        Dim dtCsv As New DataTable
        Dim strCsv As New System.Text.StringBuilder

        Try
            dtCsv = objExpenses.GetExpenseDataTable(True, "", 0, "", "", 0D, False, False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", _
                                                    "", "", strFieldWithoutId, strJoin)
        Catch Ex As Exception
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")
        End Try


        For k As Integer = 0 To dtCsv.Columns.Count - 1
            ' Every header name and, below, every value is followed by a comma, so each line ends
            ' with a trailing comma before CRLF.
            strCsv.Append(dtCsv.Columns(k).ColumnName + ",")
        Next
        strCsv.Append(ControlChars.CrLf)
        For i As Integer = 0 To dtCsv.Rows.Count - 1
            For k As Integer = 0 To dtCsv.Columns.Count - 1
                Dim strValue As String = dtCsv.Rows(i)(k).ToString
                ' A value containing a comma, quote, CR or LF is quoted with inner quotes doubled.
                ' For example, say "hi", ok becomes "say ""hi"", ok".
                If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then strValue = """" & strValue.Replace("""", """""") & """"
                strCsv.Append(strValue + ",")
            Next
            strCsv.Append(ControlChars.CrLf)
        Next
        ' With buffering on, the whole file is written at once and flushed before End stops the
        ' page from rendering.
        Response.Output.Write(strCsv.ToString())
        Response.Flush()
        Response.End()
    End Sub

End Class
