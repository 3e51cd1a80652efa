Imports System.Text
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.UI
Imports System.ServiceModel.Syndication
Imports System.Web.UI.WebControls

''' <summary>
''' Shows the change history of one timesheet in two paged, sortable, searchable grids: one for
''' changes to the timesheet itself and one for changes to its entries, each with CSV, Excel, Word
''' and PDF downloads. Page_Load checks the session and that the timesheet named in the query string
''' belongs to the signed-in account, fills the header controls, and binds both grids only on the
''' first load. Later events fetch the rows again with the same timesheet and account arguments,
''' then apply sort state held in view state or a text filter built from the search box. The two
''' grids keep separate sort keys and search boxes, so acting on one never changes the other. Each
''' download clears the response, writes the file and ends the request.
''' </summary>
Public Class TimesheetAduit
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objTimesheetAudit As New TTS.TimesheetAudit
    Dim objTimesheetAudits As New TTS.TimesheetAudits
    Dim objTimesheet As New TTS.Timesheet
    Dim objTimesheets As New TTS.Timesheets
    Dim objTimesheetDetailAudit As New TTS.TimesheetDetailAudit
    Dim objTimesheetDetailAudits As New TTS.TimesheetDetailAudits
    ''' <summary>
    ''' Rows of the latest timesheet-level fetch; DataGrid and both BindGrid overloads overwrite it,
    ''' and it is not kept between requests.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Set in Page_Load from the query string, then passed to every fetch and to the navigation
    ''' link.
    ''' </summary>
    Dim strTimesheetId As String
    ''' <summary>
    ''' Columns for the on-screen grid; style 107 formats the date as "Mon dd, yyyy", which is 12
    ''' characters, so LEFT keeps the whole text. ISNULL stops a missing middle initial from making
    ''' the whole name NULL: "Ann", NULL, "Lee" gives "Ann  Lee" with two spaces.
    ''' </summary>
    Dim strField() As String = {"tblTimesheetAudit.TimesheetAuditId", " LEFT(CONVERT(VARCHAR,tblTimesheetAudit.UpdateDate, 107), 12) as UpdateDate", "tblTimesheetAudit.FieldName", "tblTimesheetAudit.OldValue", "tblTimesheetAudit.NewValue", "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}
    ''' <summary>
    ''' Same columns without TimesheetAuditId; every export uses this list, so downloaded files have
    ''' no audit row key.
    ''' </summary>
    Dim strFieldWithoutId() As String = {" LEFT(CONVERT(VARCHAR,tblTimesheetAudit.UpdateDate, 107), 12) as UpdateDate", "tblTimesheetAudit.FieldName", "tblTimesheetAudit.OldValue", "tblTimesheetAudit.NewValue", "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}
    ''' <summary>
    ''' The outer join keeps audit rows whose UpdateById matches no employee; for those rows
    ''' NameUpdateBy comes back NULL.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblEmployee on tblTimesheetAudit.UpdateById = tblEmployee.EmployeeId"}
    ''' <summary>
    ''' Rows of the latest entry-level fetch, overwritten by DataGridDetail and both BindGridDetail
    ''' overloads.
    ''' </summary>
    Dim dtDetail As New DataTable

    ''' <summary>
    ''' The order matters: session check, then id check, then ownership check, and only after that
    ''' is anything rendered or bound.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' No employee object in the session sends the user to the login page and stops the
        ' request.
        If Session.Item("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strTimesheetId = Request.QueryString("TimesheetId")
        ' In VB a string equals Nothing when it is Nothing or empty, so both a missing and a blank
        ' TimesheetId stop the page here.
        If strTimesheetId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' The loaded timesheet is kept in the field because LoadTag builds its header text from
        ' it.
        objTimesheet = objTimesheets.GetById(strTimesheetId)
        ' The session account id is turned into a Guid through its string form; a timesheet from
        ' another account ends the request with a message.
        If objTimesheet.AccountId <> New Guid(Session.Item("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Runs on every request, postbacks included, since the header controls are filled in code
        ' and not only on first load.
        LoadTag()
        ' Registered on each load, so the client table setup also runs after postbacks.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Loaded on each request, but its page size is used only in the first-load block below.
        GeneralPreferences = GeneralPreferencess.GetById(Session.Item("ses_objEmployee").AccountId.ToString)

        ' Grids are bound only on the first load; on postbacks the paging, sorting and search
        ' handlers bind them again themselves.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            GrdDetail.PageSize = GeneralPreferences.PageSize.Size

            Dim tagNavigation As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavigation
                .AddLink("My Timesheet", "Timesheet.aspx")
                ' The link carries the timesheet id so that following it reopens the same
                ' timesheet.
                .AddLink("Timesheet Audit", "TimesheetAduit.aspx?TimesheetId=" & strTimesheetId)
            End With

            Dim tagMenu As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                .strMenuItem = "My Timesheet"
            End With
            DataGrid()
            DataGridDetail()
        End If
    End Sub
    ''' <summary>
    ''' Puts "start - end of full name" into three header controls; the FormTagC1 header adds "
    ''' Details" to mark the entry-level section.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = DirectCast(Me.Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = DirectCast(Me.Page.FindControl("tagHeader"), HeaderTag)
        With tagHeader
            .strHeader = objTimesheet.StartDate & " - " & objTimesheet.EndDate & " of " & objTimesheet.Employee.FullName
        End With
        Dim FormTagC1 As FormTagC = DirectCast(Me.Page.FindControl("FormTagC1"), FormTagC)
        With FormTagC1
            .strHeader = objTimesheet.StartDate & " - " & objTimesheet.EndDate & " of " & objTimesheet.Employee.FullName & " Details"
        End With
        Dim tagFormC As FormTagC = DirectCast(Me.Page.FindControl("tagFormC"), FormTagC)
        With tagFormC
            .strHeader = objTimesheet.StartDate & " - " & objTimesheet.EndDate & " of " & objTimesheet.Employee.FullName
        End With
    End Sub
    ''' <summary>
    ''' First-load binding for the timesheet grid: no sort and no filter, and it shows the
    ''' empty-result message when no rows come back.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objTimesheetAudits.GetTimesheetAuditDataTable("", strTimesheetId, #1/1/1900#, "", "", "", "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            ' On a failed fetch the exception goes into the session for ErrorPage.aspx to read
            ' before the redirect.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' A zero-row result shows the message label; any rows hide it again.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Timesheet Audit found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Paging rebinds through BindGrid(), which applies the saved sort but no search text; the box
    ''' is cleared so it does not suggest a filter that is no longer in force.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Same column twice flips the stored direction; for example Name then Name gives " ASC"
        ' then " DESC", and clicking FieldName next resets it to " ASC".
        If (ViewState("sortExpr") = e.SortExpression) Then
            If (Not (ViewState("sortExprType") Is Nothing)) Then
                If (ViewState("sortExprType") = " DESC") Then
                    ViewState("sortExprType") = " ASC"
                ElseIf (ViewState("sortExprType") = " ASC") Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ' A new column, or the first sort when nothing is stored, always starts ascending.
            ViewState("sortExprType") = " ASC"
        End If
        ' Saved after the direction check, so the next click compares against this column.
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Fetches the rows again because the table is not kept between postbacks, then returns a view
    ''' sorted by the saved key if one exists.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objTimesheetAudits.GetTimesheetAuditDataTable("", strTimesheetId, #1/1/1900#, "", "", "", "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If (Not (ViewState("sortExpr") Is Nothing)) Then
            dv = New DataView
            dv.Table = dt
            ' The stored direction begins with a space, so the parts join into valid sort text
            ' such as "FieldName DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function
    ''' <summary>
    ''' Search overload: fetches the rows again and returns an unsorted view filtered on the search
    ''' text.
    ''' </summary>
    Private Function BindGrid(strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objTimesheetAudits.GetTimesheetAuditDataTable("", strTimesheetId, #1/1/1900#, "", "", "", "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView
        dv.Table = dt
        ' Search results ignore any saved sort order.
        dv.Sort = String.Empty
        Dim strSearchString As String = strSearch
        Dim myRegEx As System.Text.RegularExpressions.Regex
        myRegEx = New System.Text.RegularExpressions.Regex("[^0-9]")
        strSearchString = myRegEx.Replace(strSearchString, "")
        Dim intSearchInt As Integer
        Int32.TryParse(strSearchString, intSearchInt)
        ' The raw search text is escaped before it is placed inside the quoted LIKE patterns
        ' below.
        Dim strFilterSearch As String = EscapeLikeValue(strSearch)
        ' Any match in one of the five text columns keeps the row; UpdateDate is already text from
        ' the SQL conversion, so searching "Jan" matches dates shown as "Jan ...".
        dv.RowFilter = "UpdateDate LIKE '%" & strFilterSearch & "%' Or FieldName LIKE '%" & strFilterSearch & "%' Or OldValue LIKE '%" & strFilterSearch & "%' Or NewValue LIKE '%" & strFilterSearch & "%' Or NameUpdateBy LIKE '%" & strFilterSearch & "%'"
        Return dv
    End Function
    ''' <summary>
    ''' Empty box shows the full list with the saved sort; otherwise the filtered, unsorted view is
    ''' bound.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Timesheet.aspx")
    End Sub
    ''' <summary>
    ''' Sends the timesheet audit rows as an HTML table under a Word content type and .doc name.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                ' A DataGrid built in code is not on the page, so it has no paging and renders
                ' every row.
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objTimesheetAudits.GetTimesheetAuditDataTable("", strTimesheetId, #1/1/1900#, "", "", "", "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                ' Ending the response here keeps the page's own markup out of the downloaded file.
                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Same HTML table as the Word export, sent under an Excel content type and .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objTimesheetAudits.GetTimesheetAuditDataTable("", strTimesheetId, #1/1/1900#, "", "", "", "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Renders the rows to HTML the same way, then converts that HTML into a PDF written straight
    ''' to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objTimesheetAudits.GetTimesheetAuditDataTable("", strTimesheetId, #1/1/1900#, "", "", "", "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                ' A4 page with 10-point left, right and top margins and no bottom margin.
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                ' The writer must be attached to the document before Open so that parsed content
                ' reaches the output stream.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Close finishes the PDF structure; it has to run before Flush sends the bytes.
                pdfDoc.Close()
                objResponse.Flush()
                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Escapes text for a DataView LIKE pattern in a quoted literal, so that characters in the
    ''' search are matched as typed. For example "50%" becomes "50[%]" and "O'Neil" becomes
    ''' "O''Neil".
    ''' </summary>
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sbValue As New StringBuilder()
        For Each c As Char In strValue
            Select Case c
                ' Brackets and both wildcard characters are wrapped in brackets, which makes each
                ' one a literal character.
                Case "["c, "]"c, "*"c, "%"c
                    sbValue.Append("[").Append(c).Append("]")
                Case "'"c
                    ' A single quote is doubled because the pattern sits inside a single-quoted
                    ' literal in the filter.
                    sbValue.Append("''")
                Case Else
                    sbValue.Append(c)
            End Select
        Next
        Return sbValue.ToString()
    End Function
    ''' <summary>
    ''' Wraps a value in double quotes and doubles any inner quote; for example ab"c becomes
    ''' "ab""c".
    ''' </summary>
    Private Function CsvQuote(ByVal strValue As String) As String
        Return """" & strValue.Replace("""", """""") & """"
    End Function
    ''' <summary>
    ''' Builds CSV text by hand: column names go unquoted, each value goes through CsvQuote, every
    ''' field including the last gets a trailing comma, and each line ends in CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        ' Buffering holds the output until the Flush below.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dtEvents As New DataTable
        Dim sb As New StringBuilder()
        Try
            dtEvents = objTimesheetAudits.GetTimesheetAuditDataTable("", strTimesheetId, #1/1/1900#, "", "", "", "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Header line made of column names, for example UpdateDate,FieldName,...
        For k As Integer = 0 To dtEvents.Columns.Count - 1
            'add separator 
            sb.Append(dtEvents.Columns(k).ColumnName + ","c)
        Next
        'append new line 
        sb.Append(vbCr & vbLf)
        ' One line per row, so a table with two rows and five columns gives two lines of five
        ' quoted fields each.
        For i As Integer = 0 To dtEvents.Rows.Count - 1
            'Loop through each column 
            For k As Integer = 0 To dtEvents.Columns.Count - 1
                'add separator 
                sb.Append(CsvQuote(dtEvents.Rows(i)(k).ToString()) + ","c)
            Next
            'append new line 
            sb.Append(vbCr & vbLf)
        Next
        ' The file is written in one go after the whole text is built.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
    ''' <summary>
    ''' First-load binding for the entry grid; works like DataGrid but uses the detail table and its
    ''' own message label.
    ''' </summary>
    Private Sub DataGridDetail()
        Try
            dtDetail = objTimesheetDetailAudits.GetTimesheetDetailAuditDataTable(strTimesheetId, Session.Item("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        GrdDetail.DataSource = dtDetail
        GrdDetail.DataBind()
        If dtDetail.Rows.Count <= 0 Then
            lblNoRecordMessageDetail.Visible = True
            lblNoRecordMessageDetail.Text = "<br/>(No Timesheet Entry Audit found)"
        Else
            lblNoRecordMessageDetail.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fetches the entry rows again and sorts by the detail grid's own view-state keys, which the
    ''' timesheet grid never touches.
    ''' </summary>
    Private Function BindGridDetail() As DataView
        Dim dv As New DataView
        Try
            dtDetail = objTimesheetDetailAudits.GetTimesheetDetailAuditDataTable(strTimesheetId, Session.Item("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If (Not (ViewState("sortExprDetail") Is Nothing)) Then
            dv = New DataView
            dv.Table = dtDetail
            dv.Sort = ViewState("sortExprDetail") & ViewState("sortExprTypeDetail")
        Else
            dv = dtDetail.DefaultView
        End If
        Return dv
    End Function
    ''' <summary>
    ''' Entry search: adds ProjectName and NameUpdateBy text matches and, when the search has
    ''' digits, a numeric TotalTime test.
    ''' </summary>
    Private Function BindGridDetail(strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dtDetail = objTimesheetDetailAudits.GetTimesheetDetailAuditDataTable(strTimesheetId, Session.Item("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dtDetail
        dv.Sort = String.Empty
        Dim strSearchString As String = strSearch
        Dim myRegEx As System.Text.RegularExpressions.Regex
        myRegEx = New System.Text.RegularExpressions.Regex("[^0-9]")
        ' Removes every non-digit: "2h 30" becomes "230", while "abc" becomes empty.
        strSearchString = myRegEx.Replace(strSearchString, "")
        Dim intSearchInt As Integer
        ' An empty or too-long digit string fails TryParse, and then the TotalTime clause is left
        ' out.
        Dim blnIsNumber As Boolean = Int32.TryParse(strSearchString, intSearchInt)
        Dim strFilterSearch As String = EscapeLikeValue(strSearch)
        ' For "2h 30" the filter gains " Or TotalTime IN (230)"; every LIKE part still uses the
        ' full escaped text "2h 30".
        dv.RowFilter = "UpdateDate LIKE '%" & strFilterSearch & "%' Or FieldName LIKE '%" & strFilterSearch & "%' Or OldValue LIKE '%" & strFilterSearch & "%' Or NewValue LIKE '%" & strFilterSearch & "%' Or ProjectName LIKE '%" & strFilterSearch & "%'" & If(blnIsNumber, " Or TotalTime IN (" & intSearchInt & ")", "") & " Or NameUpdateBy LIKE '%" & strFilterSearch & "%'"
        Return dv
    End Function

    ''' <summary>
    ''' Paging rebinds with the saved detail sort only and clears the detail search box, the same
    ''' way as the timesheet grid.
    ''' </summary>
    Private Sub GrdDetail_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GrdDetail.PageIndexChanging
        GrdDetail.PageIndex = e.NewPageIndex
        GrdDetail.DataSource = BindGridDetail()
        GrdDetail.DataBind()
        txtSearchDetail.Text = ""
    End Sub
    ''' <summary>
    ''' Empty box shows the full sorted entry list; otherwise the filtered, unsorted view is bound.
    ''' </summary>
    Private Sub btnSearchDetail_Click(sender As Object, e As EventArgs) Handles btnSearchDetail.Click
        Dim strSearch As String = txtSearchDetail.Text.ToString()
        If strSearch.Length > 0 Then
            GrdDetail.DataSource = BindGridDetail(strSearch)
        Else
            GrdDetail.DataSource = BindGridDetail()
        End If
        GrdDetail.DataBind()

    End Sub
    Private Sub btnbackDetail_Click(sender As Object, e As EventArgs) Handles btnbackDetail.Click
        Response.Redirect("Timesheet.aspx")
    End Sub
    ''' <summary>
    ''' Same hand-built CSV as btnCSV_Click, filled from the entry audit table, whose columns come
    ''' from the detail fetch.
    ''' </summary>
    Private Sub btnCSVDetail_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSVDetail.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dtEvents As New DataTable
        Dim sb As New StringBuilder()
        Try
            dtEvents = objTimesheetDetailAudits.GetTimesheetDetailAuditDataTable(strTimesheetId, Session.Item("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For k As Integer = 0 To dtEvents.Columns.Count - 1
            'add separator 
            sb.Append(dtEvents.Columns(k).ColumnName + ","c)
        Next
        'append new line 
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dtEvents.Rows.Count - 1
            'Loop through each column 
            For k As Integer = 0 To dtEvents.Columns.Count - 1
                'add separator 
                sb.Append(CsvQuote(dtEvents.Rows(i)(k).ToString()) + ","c)
            Next
            'append new line 
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
    ''' <summary>
    ''' Excel download of all entry audit rows as an HTML table.
    ''' </summary>
    Private Sub btnExcelDetail_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcelDetail.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objTimesheetDetailAudits.GetTimesheetDetailAuditDataTable(strTimesheetId, Session.Item("ses_objEmployee").AccountId.ToString)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' PDF download of all entry audit rows, using the same A4 HTML-to-PDF steps as btnPDF_Click.
    ''' </summary>
    Private Sub btnPDFDetail_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDFDetail.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objTimesheetDetailAudits.GetTimesheetDetailAuditDataTable(strTimesheetId, Session.Item("ses_objEmployee").AccountId.ToString)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.Flush()
                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Word download of all entry audit rows as an HTML table.
    ''' </summary>
    Private Sub btnWordDetail_Click(sender As Object, e As ImageClickEventArgs) Handles btnWordDetail.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objTimesheetDetailAudits.GetTimesheetDetailAuditDataTable(strTimesheetId, Session.Item("ses_objEmployee").AccountId.ToString)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Same toggle as Grd_Sorting, but stored under the detail keys so each grid keeps its own
    ''' order.
    ''' </summary>
    Private Sub GrdDetail_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles GrdDetail.Sorting
        If (ViewState("sortExprDetail") = e.SortExpression) Then
            If (Not (ViewState("sortExprTypeDetail") Is Nothing)) Then
                If (ViewState("sortExprTypeDetail") = " DESC") Then
                    ViewState("sortExprTypeDetail") = " ASC"
                ElseIf (ViewState("sortExprTypeDetail") = " ASC") Then
                    ViewState("sortExprTypeDetail") = " DESC"
                End If
            End If
        Else
            ViewState("sortExprTypeDetail") = " ASC"
        End If
        ViewState("sortExprDetail") = e.SortExpression
        GrdDetail.DataSource = BindGridDetail()
        GrdDetail.DataBind()
        txtSearchDetail.Text = ""
    End Sub
End Class
