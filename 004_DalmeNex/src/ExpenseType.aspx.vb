' Serves a page for listing, searching, sorting, adding, editing and changing the status of the
' expense types that belong to the signed-in employee's account. It also exports that list as
' document, spreadsheet, PDF and CSV downloads. Each postback builds a new page instance, so the
' working record objExpenseType starts fresh on every request. The selected record's key
' (ViewState "IDExpr") and the sort settings (ViewState "sortExpr" and "sortExprType") are kept
' across postbacks. Selecting a grid row calls SetValue, which fills the form and switches to edit
' mode, and ClearValue switches back to add mode. Every save runs GetValuse, then SaveValues, then
' ClearValue, then a grid reload, and any data failure stores the exception in session and
' redirects to the error page.
Imports TTS
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports System.Text
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Public Class ExpenseType
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objExpenseType As New TTS.ExpenseType
    Dim objExpenseTypes As New TTS.ExpenseTypes
    ''' <summary>
    ''' Passed as the third argument to TTS.Utilities.GetStatus when the status radio list is
    ''' filled; nothing in this page changes it from True.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared table that each grid load overwrites, so it always holds the result of the latest
    ''' fetch.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' The grid columns, including the ExpenseTypeId key read back through Grd.DataKeys. The
    ''' TaxCodeName and StatusName aliases are the column names that the search RowFilter in
    ''' BindGrid(strSearch) relies on.
    ''' </summary>
    Dim strField() As String = {"tblExpenseType.ExpenseTypeId", "tblExpenseType.ID", "tblExpenseType.Name", "tblTaxCode.Name as TaxCodeName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The same columns without the key, used by every export so the internal id is not written
    ''' out.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblExpenseType.ID", "tblExpenseType.Name", "tblTaxCode.Name as TaxCodeName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Outer joins keep expense types that have no tax code or no status; those rows get null
    ''' TaxCodeName or StatusName.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblTaxCode on tblExpenseType.TaxCodeId = tblTaxCode.TaxCodeId", _
                " LEFT OUTER JOIN tblStatus on tblExpenseType.StatusId = tblStatus.StatusId"}
#Region "Transaction"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object type the request is sent to login. By default Response.Redirect
        ' ends the response, so the code below is skipped.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on every request, postbacks included, so the header and privilege tags are set
        ' before any event handler runs.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Preferences are loaded again on each request from the employee's account id. On the
        ' first load they set the grid page size.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' The grid and both selection lists are bound only on the first load. After that, view
        ' state keeps them and the event handlers rebind the grid.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim objUserControlNav As System.Web.UI.UserControl = DirectCast(Page.FindControl("tagNavigation"), DalmeNex.NavigationTag)
            With DirectCast(objUserControlNav, DalmeNex.NavigationTag)
                .AddLink("Expense Type", "ExpenseType.aspx")
            End With
            Dim objUserControlMenu As System.Web.UI.UserControl = DirectCast(Page.FindControl("tagMenu"), DalmeNex.MenuTag)
            With DirectCast(objUserControlMenu, DalmeNex.MenuTag)
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Expense Setup"
                .strMenuSub = "Expense Type"
            End With
            DataGrid()
            FillStatusRadioList()
            TaxCodeDropDown()
        End If
        LabID.Visible = False
    End Sub
    Private Sub LoadTag()
        Dim objUserControlStartTags As System.Web.UI.UserControl = DirectCast(Page.FindControl("tagStartTags"), DalmeNex.StartTags)
        With DirectCast(objUserControlStartTags, DalmeNex.StartTags)
            .SetFilePrivileges()
        End With
        Dim objUserControlHeader As System.Web.UI.UserControl = DirectCast(Page.FindControl("tagHeader"), DalmeNex.HeaderTag)
        With DirectCast(objUserControlHeader, DalmeNex.HeaderTag)
            .strHeader = "Expense Types"
        End With
        Dim objUserControlFormA As System.Web.UI.UserControl = DirectCast(Page.FindControl("tagFormA"), DalmeNex.FormTagA)
        With DirectCast(objUserControlFormA, DalmeNex.FormTagA)
            .strHeader = "Expense Type"
        End With
        Dim objUserControlFormC As System.Web.UI.UserControl = DirectCast(Page.FindControl("tagFormC"), DalmeNex.FormTagC)
        With DirectCast(objUserControlFormC, DalmeNex.FormTagC)
            .strHeader = "Expense Types"
        End With
    End Sub


    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim aryStatus As New ArrayList
        Try
            ' The status choices are bound in the order GetStatus returns them. SelectedIndex 0 is
            ' set before DataBind, so the first status is the default on first load.
            aryStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = aryStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim iRow As Integer = 0
        ' Linear search by value. If no item matches strStatusId, the current selection is left as
        ' it was.
        For iRow = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(iRow).Value Then
                radStatus.SelectedIndex = iRow
                Exit For
            End If
        Next
    End Sub
    Private Sub TaxCodeDropDown()
        Dim objTaxCode As New TTS.TaxCode
        Dim objTaxCodes As New TTS.TaxCodes
        Dim aryTaxCodes As New ArrayList
        Try
            ' Fetches the tax codes scoped to the employee's account; the other arguments are
            ' passed as blank or placeholder filters.
            aryTaxCodes = objTaxCodes.GetTaxCodes(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Adds a "<None>" entry at index 0, so an expense type can be saved without choosing a tax
        ' code.
        objTaxCode.TaxCodeId = New System.Guid("00000000-0000-0000-0000-000000000000")
        objTaxCode.Name = "<None>"
        aryTaxCodes.Insert(0, objTaxCode)
        ddTaxCode.DataSource = aryTaxCodes
        ddTaxCode.DataValueField = "TaxCodeId"
        ddTaxCode.DataTextField = "Name"
        ddTaxCode.DataBind()
    End Sub
    Private Sub SetTaxCodeDropdown()
        ' Comparing a Guid with Nothing tests it against the default Guid, so the tax code is
        ' matched only after a record with a key has been loaded.
        If Not objExpenseType.ExpenseTypeId = Nothing Then
            Dim iRow As Integer = 0
            For iRow = 0 To ddTaxCode.Items.Count - 1
                ' Matches by the string form of the Guid against item values. If no item matches,
                ' the dropdown keeps its current selection.
                If objExpenseType.TaxCodeId.ToString = ddTaxCode.Items(iRow).Value Then
                    ddTaxCode.SelectedIndex = iRow
                    ddTaxCode.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub DataGrid()
        Try
            ' Fetches the same data as BindGrid but applies no saved sort, so after a save or
            ' delete the grid shows the default order.
            dt = objExpenseTypes.GetExpenseTypeDataTable(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        With Grd
            .DataSource = dt
            .DataBind()
        End With
        ' An empty result still binds the grid, and the message label takes the place of the
        ' missing rows.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Expense Type found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        ' Paging rebinds through the unfiltered BindGrid, so any active search is dropped. The
        ' search box is emptied to match, and the form is reset to add mode.
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The data key of the chosen row is the ExpenseTypeId. SetValue loads that record into the
        ' form.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ' Storing the key here puts the page in edit mode. GetValuse, imgupdate_Click and
        ' imgDelete_Click all check for this value.
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the current sort column flips its direction; clicking a new column starts at
        ' ascending. For example, clicking Name gives "Name ASC", clicking Name again gives "Name
        ' DESC", and then clicking ID gives "ID ASC".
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
    Private Function BindGrid() As DataView
        Dim dvDataTable As New DataView
        Try
            dt = objExpenseTypes.GetExpenseTypeDataTable(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The sort string joins the column with its direction, for example "Name" & " DESC" gives
        ' "Name DESC". With no saved sort, the table's default view is returned.
        If Not (ViewState("sortExpr")) Is Nothing Then
            dvDataTable = New DataView()
            dvDataTable.Table = dt
            dvDataTable.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dvDataTable = dt.DefaultView()
        End If
        Return dvDataTable
    End Function
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvDataTable As New DataView
        Try
            dt = objExpenseTypes.GetExpenseTypeDataTable(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dvDataTable = New DataView
        dvDataTable.Table = dt
        ' Search results ignore any saved sort and keep the order the data was fetched in.
        dvDataTable.Sort = String.Empty
        Dim strIDOrder As String = strSearch
        ' Takes only the digits of the search text to match the numeric ID. For example, "Fuel 12"
        ' gives "12", so iID is 12. With no digits, or a number too large for Integer, TryParse
        ' fails and iID stays 0.
        Dim rgxDigits As Regex = New Regex("[^0-9]")
        strIDOrder = rgxDigits.Replace(strIDOrder, "")
        Dim iID As Integer
        Integer.TryParse(strIDOrder, iID)
        ' Wraps [, ], * and % in brackets so the LIKE filter treats them as literal characters,
        ' and doubles single quotes so they stay inside the string. For example, "50%" becomes
        ' "50[%]".
        Dim strFilterSearch As String = Regex.Replace(strSearch, "[\[\]*%]", "[$0]").Replace("'", "''")
        ' A row matches if its name, status name or tax code name contains the text, or if its ID
        ' equals the digits taken from the search. When iID is 0, the ID part matches only rows
        ' whose ID is 0.
        dvDataTable.RowFilter = "Name LIKE '%" & strFilterSearch & "%' Or StatusName LIKE '%" & strFilterSearch & "%' Or TaxCodeName Like'%" & strFilterSearch & "%' Or ID in (" & iID & ")"
        Return dvDataTable
    End Function

    ''' <summary>
    ''' Puts the form in add mode. Clearing IDExpr makes the next GetValuse fill the creation fields
    ''' instead of the modification fields.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtName.Text = ""
        ddTaxCode.SelectedIndex = -1
        chkIsShowQuantity.Checked = False
        txtQuantityCaption.Text = ""
        ' Index 1 selects the second status in the list as the default for a new record.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True

        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub
    Private Sub SetValue(ByVal strID As String)
        Try
            objExpenseType = objExpenseTypes.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' An ID of 0 is shown as blank. GetValuse turns a blank box back into 0.
        txtID.Text = IIf(objExpenseType.ID = 0, "", objExpenseType.ID)
        txtName.Text = objExpenseType.Name.ToString
        SetTaxCodeDropdown()
        chkIsShowQuantity.Checked = objExpenseType.IsShowQuantity
        txtQuantityCaption.Text = objExpenseType.QuantityCaption.ToString
        SetValuesStatus(objExpenseType.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The name is encoded as a JavaScript string, so quotes in it cannot break the confirm
        ' dialog script.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ExpenseType named " & HttpUtility.JavaScriptStringEncode(objExpenseType.Name) & " ?')"
    End Sub
#End Region


#Region "Button"
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' Empty search text falls back to the unfiltered, sorted view.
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
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' Reloads the stored record before the form values are copied onto it, so fields
                ' the form does not show keep their stored values when saved.
                objExpenseType = objExpenseTypes.GetById(ViewState("IDExpr").ToString)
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
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ClearValue()
        ' Suggests the next ID as IDCheck for the account plus one. For example, a result of 7
        ' fills the box with "8". The user can still edit it.
        Dim iID As Integer = objExpenseTypes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = iID.ToString
        upAddIn.Visible = True
    End Sub
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' Sets the record's status to the fixed status id in this call and uses the
                ' returned object. SaveValues then saves that object.
                objExpenseType = objExpenseTypes.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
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
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        ' The save button is shown only in add mode, so IDExpr is empty here and GetValuse fills
        ' the creation fields on a fresh record.
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ' Unlike imgSave_Click, the form panel stays open and the next suggested ID is filled in,
        ' so another record can be entered straight away.
        ClearValue()
        Dim iID As Integer = objExpenseTypes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = iID.ToString
        DataGrid()
    End Sub
#End Region


#Region "Save"
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Not ViewState("IDExpr") Is Nothing Then
            ' Edit branch: the key comes from view state, not from the form.
            objExpenseType.ExpenseTypeId = New System.Guid(ViewState("IDExpr").ToString)
            If Not objExpenseType.StatusId = New System.Guid(radStatus.SelectedItem.Value) Then
                ' When the chosen status differs from the stored one, SetStatusGUID returns a
                ' record that replaces objExpenseType. The form values below are then applied to
                ' that returned record.
                objExpenseType = objExpenseTypes.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Dates are converted from server time into the employee's session time zone.
            objExpenseType.ModificationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objExpenseType.ModifyById = New System.Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objExpenseType.StatusId = New System.Guid(radStatus.SelectedItem.Value)
            objExpenseType.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objExpenseType.CreatedById = New System.Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objExpenseType.CreationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objExpenseType.AccountId = New System.Guid(Session("ses_objEmployee").AccountId.ToString)
        ' A blank ID box becomes 0; any other text is converted to the number stored.
        objExpenseType.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objExpenseType.Name = txtName.Text.ToString
        objExpenseType.TaxCodeId = DropDownValue(ddTaxCode)
        objExpenseType.IsShowQuantity = chkIsShowQuantity.Checked
        objExpenseType.QuantityCaption = txtQuantityCaption.Text.ToString
    End Sub
    Private Sub SaveValues()
        Try
            ' Only TTS.TSException is caught and redirected; any other exception from Save
            ' propagates.
            objExpenseTypes.Save(objExpenseType, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    Private Function DropDownValue(ByRef dd As DropDownList) As System.Guid
        ' With no items there is no selection to read, so the default Guid value is returned.
        If dd.Items.Count > 0 Then
            Return New System.Guid(dd.SelectedItem.Value)
        Else
            Return Nothing
        End If
    End Function
#End Region

    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using writer As New StringWriter()
            Using htmlWriter As New HtmlTextWriter(writer)
                ' An in-memory DataGrid renders the rows as an HTML table, which is written out as
                ' a .doc attachment.
                Dim dtgrid As New DataGrid()
                Try
                    dtgrid.DataSource = objExpenseTypes.GetExpenseTypeDataTable(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dtgrid.DataBind()
                dtgrid.RenderControl(htmlWriter)
                objResponse.Write(writer.ToString())
                ' Ending the response keeps the page's own markup out of the download.
                objResponse.End()
            End Using
        End Using
    End Sub

    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using writer As New StringWriter()
            Using htmlWriter As New HtmlTextWriter(writer)
                ' Renders the rows as an HTML table and sends it as an .xls attachment. The steps
                ' are the same as the document export.
                Dim dtgrid As New DataGrid()
                Try
                    dtgrid.DataSource = objExpenseTypes.GetExpenseTypeDataTable(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dtgrid.DataBind()
                dtgrid.RenderControl(htmlWriter)
                objResponse.Write(writer.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using writer As New StringWriter()
            Using htmlWriter As New HtmlTextWriter(writer)
                Dim dtgrid As New DataGrid()
                Try
                    dtgrid.DataSource = objExpenseTypes.GetExpenseTypeDataTable(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dtgrid.DataBind()
                dtgrid.RenderControl(htmlWriter)
                Dim sr As New StringReader(writer.ToString())
                ' A4 page with left, right and top margins of 10 points and no bottom margin.
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be bound to the response stream before Open, so that the parsed
                ' HTML goes straight into the download.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Closing the document finishes the PDF on the output stream before it is flushed
                ' and the response ends.
                pdfDoc.Close()
                objResponse.Flush()
                objResponse.End()
            End Using
        End Using
    End Sub

    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        ' Buffering holds the CSV until Flush, after the whole text has been built.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' This local table hides the shared dt field, so an export leaves the grid's data as it
        ' was.
        Dim dt As New DataTable
        Dim strStartRow As New Text.StringBuilder
        Try
            dt = objExpenseTypes.GetExpenseTypeDataTable(True, "", 0, "", "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For jCol As Integer = 0 To dt.Columns.Count - 1
            ' Every value, the last in a row included, is followed by a comma, and rows end with
            ' CR LF. Row values are wrapped in double quotes, with inner quotes doubled.
            strStartRow.Append(dt.Columns(jCol).ColumnName + ",")
        Next jCol
        ' The header names are written without quotes.
        strStartRow.Append(vbCr & vbLf)
        For iRow As Integer = 0 To dt.Rows.Count - 1
            For jCol As Integer = 0 To dt.Columns.Count - 1
                ' For example, a value of Fuel "Diesel" is written as "Fuel ""Diesel""",
                strStartRow.Append("""" & dt.Rows(iRow)(jCol).ToString().Replace("""", """""") & """,")
            Next jCol
            strStartRow.Append(vbCr & vbLf)
        Next iRow
        Response.Output.Write(strStartRow.ToString)
        Response.Flush()
        Response.End()
    End Sub

End Class
