' An ASP.NET page that lists the signed-in employee's account priority records, and lets the user
' search, sort, add, edit, change status on and export them. Page_Load checks the session,
' configures the layout tags, and on the first request binds the grid and the status radio list.
' Selecting a row loads the record into the edit panel and keeps its key in ViewState("IDExpr").
' That key decides whether GetValuse fills an update or a new record, and ClearValue removes it.
' Save, update and delete each end with SaveValues, ClearValue and DataGrid, in that order. The
' exports run the same query with strFieldWithoutId and write Word, Excel, PDF or CSV straight to
' the response.
Option Explicit On

Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text.pdf
Imports System.IO
Imports System.Text.RegularExpressions
Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Data

Public Class Priority
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced on every load by the preferences stored for the session account, so this initial
    ''' instance only serves until Page_Load runs.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess

    ''' <summary>
    ''' Record being edited, rebuilt on each request. On a plain save it is a fresh object. On
    ''' update and delete it is reloaded, because the selected key survives postbacks only through
    ''' ViewState("IDExpr").
    ''' </summary>
    Dim objPriority As New TTS.Priority
    Dim objPrioritys As New TTS.Prioritys

    ''' <summary>
    ''' Passed to Utilities.GetStatus and never changed on this page.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True

    ''' <summary>
    ''' Holds the last fetched table; DataGrid reads its row count to decide whether to show the
    ''' empty message.
    ''' </summary>
    Dim dt As New DataTable
    ' don't forget to change in sp and function also. (not forget)
    Dim strField As String() = {"tblPriority.PriorityId", "tblPriority.ID", "tblPriority.Name", "tblPriority.PriorityOrder", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns without PriorityId, used only by the exports so the key column is not written
    ''' to files.
    ''' </summary>
    Dim strFieldWithoutId As String() = {"tblPriority.ID", "tblPriority.Name", "tblPriority.PriorityOrder", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The outer join keeps priorities that have no matching status row; their StatusName is then
    ''' null.
    ''' </summary>
    Dim strJoin As String() = {" LEFT OUTER JOIN tblStatus on tblPriority.StatusId = tblStatus.StatusId"}

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Response.End stops the rest of the page from running for a request without a session
        ' object type.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on postbacks too, so privileges and headers are applied on every request.
        LoadTag()

        ' Registered on every load, postbacks included.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = DirectCast(GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString), TTS.GeneralPreferences)

        If Not IsPostBack Then
            ' Page size comes from the account preferences and is set only on the first request.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            'No Security.
            Dim NavigationTag As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            With NavigationTag
                .AddLink("Priority", "Priority.aspx")
            End With

            Dim MenuTag As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            With MenuTag
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Project / Task Setup"
                .strMenuSub = "Priority"
            End With

            ' The grid binds before the status list is filled; both happen only on the first
            ' request.
            DataGrid()
            FillStatusRadioList()
        End If

        ' Hidden on every request, postbacks included.
        LabID.Visible = False
    End Sub


    ' begin function
    Private Sub LoadTag()
        Dim StartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        With StartTags
            .SetFilePrivileges()
        End With

        Dim HeaderTag As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        With HeaderTag
            .strHeader = "Priorities"
        End With

        Dim FormTag As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        With FormTag
            .strHeader = "Priority"
        End With

        Dim FormTag2 As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        With FormTag2
            .strHeader = "Priorities"
        End With
    End Sub
    'Define the statusradio list
    Private Sub FillStatusRadioList()
        Dim objstatus As New TTS.Status
        Dim al As New ArrayList
        Try
            ' On failure the exception is stored in session for ErrorPage.aspx. Response.Redirect
            ' then ends the response, so the binding below is not reached.
            al = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        With radStatus
            .DataSource = al
            .DataValueField = "StatusId"
            .DataTextField = "Name"
            ' The first status is preselected on the first load, while ClearValue later selects
            ' the second item.
            .SelectedIndex = 0
            .DataBind()
        End With
    End Sub
    'Set the values for the statusradio list
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intStatusId As Integer
        ' Linear match of the stored StatusId against item values; with no match the current
        ' selection is left unchanged.
        For intStatusId = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items.Item(intStatusId).Value Then
                radStatus.SelectedIndex = intStatusId
                Exit For
            End If
        Next
    End Sub

    ' bind data grid
    Private Sub DataGrid()
        Try
            ' Fetches every priority for the session account. Apart from the account, field list
            ' and join, the arguments are the same fixed defaults used by every query on this
            ' page.
            dt = objPrioritys.GetPriorityDataTable(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Binds the table directly, ignoring any sort kept in ViewState, so after a save or delete
        ' the grid returns to the query's own order.
        Grd.DataSource = dt
        Grd.DataBind()

        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Priority found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    'Handles the paging event of the GridView
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        ' Paging re-fetches through BindGrid(), which reapplies the stored sort but not a search
        ' filter. The search box is cleared so it matches what is shown.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""
    End Sub

    'Handles the select event of the GridView
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        'set the value
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        ' The panel is shown only after SetValue has filled the fields and switched the buttons to
        ' edit mode.
        upAddIn.Visible = True
        ' Update and delete read this key on later postbacks to know which record to change.
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    'handle the sort event
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column again flips the direction, while a new column starts ascending.
        ' For example, Name gives " ASC", Name again gives " DESC", then PriorityOrder gives "
        ' ASC".
        If ViewState("sortExpr") = e.SortExpression Then
            If ViewState("sortExprType") IsNot Nothing Then
                Select Case ViewState("sortExprType")
                    Case " DESC"
                        ViewState("sortExprType") = " ASC"
                    Case " ASC"
                        ViewState("sortExprType") = " DESC"
                End Select
            End If
        Else
            ViewState("sortExprType") = " ASC"
        End If
        ' The leading space in the direction values lets them be appended directly to the column
        ' name.
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""
    End Sub

    'Bind The Grid
    Private Function BindGrid() As DataView
        Dim dv As New DataView

        Try
            dt = objPrioritys.GetPriorityDataTable(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then
            ' The sort string is column plus direction, for example "Name DESC".
            dv = New DataView() With {.Table = dt, .Sort = ViewState("sortExpr") & ViewState("sortExprType")}
        Else
            ' With no stored sort the table's own order is used.
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    'Bind The Grid With Given Filter
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView

        Try
            dt = objPrioritys.GetPriorityDataTable(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Search results ignore the stored sort.
        dv = New DataView() With {.Table = dt, .Sort = String.Empty}
        Dim p As String = strSearch
        ' Non-digits are removed and the remaining digits joined. "P-12a" gives 12, and "1 and 3"
        ' gives 13. Text with no digits, or too many to fit an Integer, fails TryParse and leaves
        ' Id at 0, so the numeric clauses then match rows whose ID or PriorityOrder is 0.
        Dim re As Regex = New Regex("[^0-9]")
        p = re.Replace(p, "")
        Dim Id As Integer
        Integer.TryParse(p, Id)

        ' Single quotes are doubled because the text is placed inside a quoted DataView filter
        ' literal. LIKE wildcard and bracket characters are wrapped in brackets to match literally.
        Dim strFilter As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' The four clauses are ORed. Searching "50%" becomes "50[%]", so it matches names or
        ' statuses containing the literal text "50%", or ID or PriorityOrder equal to 50.
        dv.RowFilter() = "Name LIKE '%" & strFilter & "%' Or StatusName LIKE '%" & strFilter & "%' Or ID in (" & Id.ToString & ") Or PriorityOrder in (" & Id.ToString & ")"

        Return dv
    End Function

    'Clears the value
    Private Sub ClearValue()
        ' Returns the panel to add mode: fields emptied, key removed, save buttons shown and
        ' update and delete hidden.
        txtID.Text = ""
        txtName.Text = ""
        txtPriorityOrder.Text = ""
        ' Selects the second status item, unlike FillStatusRadioList, which selects the first.
        radStatus.SelectedIndex = 1
        ' -1 removes the grid's row highlight.
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    'Set Value for specific record
    Private Sub SetValue(ByVal strID As String)
        Try
            ' A lookup failure redirects to the error page before any field is touched.
            objPriority = DirectCast(objPrioritys.GetById(strID), TTS.Priority)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Zero is shown as blank, and GetValuse turns blank back into 0, so an unset value
        ' round-trips as 0.
        txtID.Text = CStr(IIf(objPriority.ID = 0, "", objPriority.ID))
        txtName.Text = objPriority.Name.ToString
        txtPriorityOrder.Text = CStr(IIf(objPriority.PriorityOrder = 0, "", objPriority.PriorityOrder))
        SetValuesStatus(objPriority.StatusId.ToString)


        ' Switches the buttons to edit mode; ClearValue switches them back.
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' JavaScriptStringEncode escapes quotes and backslashes in the name so the confirm text
        ' stays a valid script string.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Priority named " & HttpUtility.JavaScriptStringEncode(objPriority.Name) & " ?')"
    End Sub

    'Search the Grid
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString

        ' An empty box gives the unfiltered, sorted view. Whitespace-only text still takes the
        ' filter path.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ' Unlike paging and sorting, the search text is kept so the user can see what was
        ' searched.
        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    'update
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click

        ' The stored record is reloaded first, so properties not on the form keep their saved
        ' values when the form values are laid over them.
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objPriority = DirectCast(objPrioritys.GetById(ViewState("IDExpr").ToString), TTS.Priority)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")

            End Try
            ' Inside GetValuse the update-or-create choice comes from ViewState("IDExpr"); the key
            ' is set here, so the update branch runs.
            GetValuse(True)
            ' Saving before ClearValue and DataGrid lets the refreshed grid include the change.
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If

    End Sub

    'cancel button
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        ' Cancel discards the form without saving.
        upAddIn.Visible = False
    End Sub

    'add button
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim result As Integer

        ClearValue()
        ' The next suggested ID is one more than IDCheck returns; for example, 7 gives 8.
        ' ClearValue runs first so the key is gone and the save takes the create branch.
        result = objPrioritys.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = result.ToString
        upAddIn.Visible = True
    End Sub

    'delete.
    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                ' Deleting is a status change to a fixed status identifier. The object returned
                ' here is then persisted by SaveValues.
                objPriority = objPrioritys.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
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

    'Save based on the status
    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click
        ' The Save button is visible only in add mode, where no key is stored, so GetValuse fills
        ' a new record.
        GetValuse(False)
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ' Save more 
    Private Sub btnSaveMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        Dim result As Integer
        ' Like save, but the panel stays open and a new ID is suggested for the next entry.
        GetValuse(False)
        SaveValues()
        ClearValue()
        ' Computed after the save, so the record just added is included.
        result = objPrioritys.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = result.ToString
        DataGrid()
    End Sub

    'To get the values and set it to priority object
    Private Sub GetValuse(Optional bEdit As Boolean = False)
        'Save values in the object
        If ViewState("IDExpr") IsNot Nothing Then
            ' If the chosen status differs, objPriority is replaced by the object SetStatusGUID
            ' returns. The lines after that write onto the returned object.
            objPriority.PriorityId = New Guid(ViewState("IDExpr").ToString)
            If objPriority.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objPriority = objPrioritys.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            ' Server local time is converted to the employee's zone; an unknown zone id makes
            ' FindSystemTimeZoneById throw.
            objPriority.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objPriority.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            ' Create branch: status, status change date, creator and creation date are all set
            ' from the form, session and the same zone conversion.
            objPriority.StatusId = New Guid(radStatus.SelectedItem.Value)
            objPriority.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objPriority.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objPriority.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        ' The account always comes from the session, never from the form.
        objPriority.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' A blank box gives 0 and "12" gives 12. Non-numeric text makes CInt throw.
        objPriority.ID = CInt(IIf(txtID.Text = "", 0, txtID.Text))
        objPriority.Name = txtName.Text.ToString
        objPriority.PriorityOrder = CInt(IIf(txtPriorityOrder.Text = "", 0, txtPriorityOrder.Text))
    End Sub

    'Save the object with database.
    Private Sub SaveValues()
        Try
            ' Only TSException is redirected to the error page; any other exception propagates.
            objPrioritys.Save(objPriority, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    'Drop down value
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim intDropDownValue As Guid
        ' With no items the default Guid is returned instead of reading SelectedItem.
        If dd.Items.Count > 0 Then
            intDropDownValue = New Guid(dd.SelectedItem.Value)
        End If
        Return intDropDownValue
    End Function

    'Word  
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        ' The local Response hides the page property. A new DataGrid, not Grd, is rendered, so the
        ' export holds every row, with no paging, sort or search.
        Dim Response = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using StringWriter = New System.IO.StringWriter()
            Using HtmlTextWriter = New System.Web.UI.HtmlTextWriter(StringWriter)
                Dim dg As New DataGrid
                Try
                    ' Uses the field list without PriorityId.
                    dg.DataSource = objPrioritys.GetPriorityDataTable(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(HtmlTextWriter)
                Response.Write(StringWriter.ToString())
                ' Ending here keeps the page's own markup out of the download.
                Response.End()
            End Using
        End Using
    End Sub

    'Excel
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim Response = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        ' The same rendered HTML table is served under a spreadsheet content type.
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using StringWriter = New System.IO.StringWriter()
            Using HtmlTextWriter = New System.Web.UI.HtmlTextWriter(StringWriter)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objPrioritys.GetPriorityDataTable(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(HtmlTextWriter)
                Response.Write(StringWriter.ToString())
                Response.End()
            End Using
        End Using
    End Sub

    'PDF
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim Response = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using StringWriter = New System.IO.StringWriter()
            Using HtmlTextWriter = New System.Web.UI.HtmlTextWriter(StringWriter)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objPrioritys.GetPriorityDataTable(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(HtmlTextWriter)
                ' The rendered HTML is parsed by HTMLWorker into an A4 document with 10-point
                ' left, right and top margins and no bottom margin.
                Dim sr As New StringReader(StringWriter.ToString)
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached to the output stream before Open. Close finishes the
                ' PDF into the stream before Response.End.
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.End()
            End Using
        End Using

    End Sub

    'CSV
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        ' Buffered output is held until the Flush below.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' This local table hides the page field, so the grid's table is left alone.
        Dim dt As New DataTable
        Dim sb As New Text.StringBuilder
        Try
            dt = objPrioritys.GetPriorityDataTable(True, "", 0, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Header names are written unquoted, each followed by a comma, so every line ends with a
        ' trailing comma.
        For k As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName & ",")
        Next
        ' Rows are separated by CRLF.
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                ' Each value is quoted with embedded quotes doubled, so He said "hi" becomes "He
                ' said ""hi""". A null value becomes "".
                sb.Append("""" & dt.Rows(i)(k).ToString.Replace("""", """""") & """" & ",")
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        ' Flush sends the buffered CSV before End stops the page.
        Response.Flush()
        Response.End()
    End Sub

End Class
