' Serves the time-off approval page: it lists the approval rows assigned to the signed-in
' employee, lets them page, sort, search and export that list, and saves approve or reject
' decisions. Every list path re-queries through GetEmployeeTimeOffAprovalDataTable with the
' session's employee and account ids, and most then drop rows through VerifySequence; the Word,
' Excel and PDF exports bind the query result directly. Sort column and direction live in
' ViewState across postbacks, while the session object ses_objEmployee supplies the ids and the
' time zone for every timestamp. Saving walks the grid rows, writes each approval by sequence 1 to
' 5, and when a follow-up approval query for the request returns nothing, sets the request's
' status, sends an email and, on approval, adjusts the balance records. Any exception is stored in
' Session("ses_objException") and the user is redirected to ErrorPage.aspx.
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Drawing.Color
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.Text

Public Class EmployeeTimeOffApproval
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced on every load by the preferences for the session's account; only its PageSize is
    ''' read, and only on the first request.
    ''' </summary>
    Private GeneralPreferences As New TTS.GeneralPreferences
    ''' <summary>
    ''' Loader object whose GetById supplies GeneralPreferences in Page_Load.
    ''' </summary>
    Private GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Shared data-access object for approvals that runs the list queries, loads by id and saves,
    ''' in every handler on the page.
    ''' </summary>
    Private objEmployeeTimeOffAprovals As New TTS.EmployeeTimeOffAprovals
    Private objEmployeeTimeOffs As New TTS.EmployeeTimeOffs
    ''' <summary>
    ''' Holds the last queried approval table; DataGrid and both BindGrid overloads overwrite it,
    ''' and since a page instance lives for one request it carries nothing between postbacks.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Column list for the on-screen grid. It keeps EmployeeTimeOffAprovalId for the row label read
    ''' in btnUpdate_Click, and EmployeeTimeOffId plus SequenceOrder, which VerifySequence reads
    ''' from every row. The dates use SQL Server style 107 cut by LEFT to 12 characters, so
    ''' StartDate and EndDate reach the page as text; that is why the search matches them with LIKE
    ''' and why sorting on them orders by text.
    ''' </summary>
    Private strField() As String = {"dbo.tblEmployeeTimeOffAproval.EmployeeTimeOffAprovalId",
                                    "dbo.tblEmployeeTimeOffAproval.EmployeeTimeOffId",
                                    "dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName",
                                    "dbo.tblTimeOffType.Name AS TimeOffTypeName",
                                    "dbo.tblEmployeeTimeOff.Description",
                                    "dbo.tblEmployeeTimeOff.DayOff",
                                    "dbo.tblEmployeeTimeOff.HoursOff",
                                    "LEFT(CONVERT(VARCHAR, dbo.tblEmployeeTimeOff.StartDate, 107), 12) as StartDate",
                                    "LEFT(CONVERT(VARCHAR, dbo.tblEmployeeTimeOff.EndDate, 107), 12) as EndDate",
                                    "tblEmployeeTimeOffAproval.SequenceOrder"}
    ''' <summary>
    ''' Column list for the exports: the same display columns without the ids and SequenceOrder, so
    ''' the downloaded files carry only readable fields.
    ''' </summary>
    Private strFieldWithoutId() As String = {"dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName",
                                    "dbo.tblTimeOffType.Name AS TimeOffTypeName",
                                    "dbo.tblEmployeeTimeOff.Description",
                                    "dbo.tblEmployeeTimeOff.DayOff",
                                    "dbo.tblEmployeeTimeOff.HoursOff",
                                    "LEFT(CONVERT(VARCHAR, dbo.tblEmployeeTimeOff.StartDate, 107), 12) as StartDate",
                                    "LEFT(CONVERT(VARCHAR, dbo.tblEmployeeTimeOff.EndDate, 107), 12) as EndDate"}
    ''' <summary>
    ''' Left outer joins keep an approval row in the result even when its time-off, employee or type
    ''' row is missing; those columns then come back null.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN dbo.tblEmployeeTimeOff ON dbo.tblEmployeeTimeOffAproval.EmployeeTimeOffId = dbo.tblEmployeeTimeOff.EmployeeTimeOffId",
                                   " LEFT OUTER JOIN dbo.tblEmployee ON dbo.tblEmployeeTimeOff.EmployeeId = dbo.tblEmployee.EmployeeId",
                                   " LEFT OUTER JOIN dbo.tblTimeOffType ON dbo.tblEmployeeTimeOff.TimeOffTypeId = dbo.tblTimeOffType.TimeOffTypeId"}

    ''' <summary>
    ''' Runs before any button or grid event of the same request, so the session check, tags and
    ''' preferences are in place when those handlers execute.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' ses_objEmployee is read without a check further down, so this guard on ses_object_type
        ' is the only barrier before those reads.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            ' Stops the request so none of the code below runs for a signed-out user.
            Response.End()
        End If

        ' Tag setup and the script registration run on every request, postbacks included, not only
        ' the first.
        LoadTag()
        ' Registered on each request so setupResponsiveTables runs again after every postback
        ' renders the grid anew.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        If Not IsPostBack Then
            ' Page size is set only on the first request; the GridView carries it in its view
            ' state afterwards.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            CType(Page.FindControl("tagNavigation"), NavigationTag).AddLink("Employee TimeOff Approval", "EmployeeTimeOffApproval.aspx")

            Dim tagMenu As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            tagMenu.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            tagMenu.strMenuItem = "Manage Approval"
            tagMenu.strMenuSub = "TimeOff Approval"
            ' First load binds the unsorted, unfiltered list; later requests leave binding to the
            ' event handlers.
            DataGrid()
        End If
        ' Hidden on every request; btnUpdate_Click runs after this and turns it back on only when
        ' at least one approval was saved.
        lblupdate.Visible = False

    End Sub

    ''' <summary>
    ''' Looks up the shared user controls by id and fills them; FindControl returns Nothing for a
    ''' missing id, and the member access that follows would then throw.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = "Employee TimeOff Approval"

        Dim tagFormTagC As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        tagFormTagC.strHeader = "Employee TimeOff Approval"
    End Sub

    ''' <summary>
    ''' Binds the grid straight from a fresh query, ignoring any sort or search held in ViewState;
    ''' it is called on first load and after every save.
    ''' </summary>
    Private Sub DataGrid()
        Try

            ' Filters by the session employee and account; the other arguments, including the
            ' fixed id literal, are the same in every list query on the page.
            dt = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString(),
                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                               "", "", "", "", "", strField, strJoin)
            ' Drops rows before binding, so the grid and the no-record message only see the rows
            ' that survive.
            VerifySequence(dt)
        Catch ex As Exception
            Session("ses_objException") = ex
            ' Redirect ends the request, so the binding below is not reached after a failure.
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()
        ' Zero surviving rows shows the message instead of an empty grid.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Employee TimeOff found)"
        End If
    End Sub

    ''' <summary>
    ''' Removes from the table every row for which IsEmployeeTimeOffSequnceRight returns True, given
    ''' the account id, the row's EmployeeTimeOffId and its SequenceOrder; the table is changed in
    ''' place. SequenceOrder goes through CInt, so a DBNull there throws.
    ''' </summary>
    Private Sub VerifySequence(ByRef dtVerifySequence As DataTable)
        Dim arrList As New ArrayList
        Dim intCount As Integer


        ' This first pass only records row indexes, because removing rows while walking forward
        ' would shift later rows past the loop counter.
        For intCount = 0 To dtVerifySequence.Rows.Count - 1
            If objEmployeeTimeOffAprovals.IsEmployeeTimeOffSequnceRight(Session("ses_objEmployee").AccountId.ToString(), dtVerifySequence.Rows(intCount)("EmployeeTimeOffId").ToString(), CInt(dtVerifySequence.Rows(intCount)("SequenceOrder"))) Then
                arrList.Add(intCount)
            End If
        Next

        ' Indexes are removed from the highest down. Example: matches at 1 and 3 in a five-row
        ' table; removing 3 then 1 hits the right rows, whereas removing 1 first would slide old
        ' row 3 to index 2, and index 3 would then remove old row 4.
        For intCount = arrList.Count - 1 To 0 Step -1
            dtVerifySequence.Rows.RemoveAt(CInt(arrList(intCount)))
        Next
    End Sub

    ''' <summary>
    ''' Sets the new page index before rebinding. The source is rebuilt from a new query with the
    ''' ViewState sort but no search filter, and clearing the search box keeps it in step with that
    ''' unfiltered list.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource() = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Toggles direction when the same column is clicked again and resets to ascending for a new
    ''' column. Example: StartDate clicked three times gives " ASC", " DESC", " ASC"; a click on
    ''' EmployeeName after that gives " ASC".
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not Me.ViewState("sortExprType") Is Nothing Then

                If Me.ViewState("sortExprType") = " DESC" Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf Me.ViewState("sortExprType") = " ASC" Then
                    Me.ViewState("sortExprType") = " DESC"
                End If

            End If
        Else
            ' The leading space lets BindGrid append the direction straight to the column name,
            ' giving for example "StartDate ASC".
            Me.ViewState("sortExprType") = " ASC"

        End If
        ' Stored after the comparison above, so the next click is compared against this column.
        Me.ViewState("sortExpr") = e.SortExpression

        Grd.DataSource() = BindGrid()
        Grd.DataBind()
        ' Sorting rebinds the unfiltered list, so the search box is cleared to match.
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Re-queries, filters with VerifySequence and wraps the table in a DataView sorted by the
    ''' ViewState column and direction, or returns the table's default view when no sort has been
    ''' chosen.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvResult As New DataView
        Try

            dt = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString(),
                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                               "", "", "", "", "", strField, strJoin)
            VerifySequence(dt)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not Me.ViewState("sortExpr") Is Nothing Then

            dvResult = New DataView
            dvResult.Table = dt
            ' Concatenation yields "Column ASC" or "Column DESC"; the column comes from the grid's
            ' SortExpression, so it must name a column in the strField result.
            dvResult.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            dvResult = dt.DefaultView
        End If

        Return dvResult
    End Function

    ''' <summary>
    ''' Same query as the parameterless overload, but returns a view filtered by the search text
    ''' across the display columns, with any sort removed.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvResult As New DataView
        Try

            dt = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString(),
                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                               "", "", "", "", "", strField, strJoin)
            VerifySequence(dt)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dvResult = New DataView
        dvResult.Table = dt
        ' An empty sort means search results appear in query order even when a sort is stored in
        ' ViewState.
        dvResult.Sort() = String.Empty

        ' Keeps only the digits of the search text for the numeric comparisons. Example: "8 hrs"
        ' becomes "8"; "a1b2" becomes "12".
        Dim integer_as_string As String = strSearch
        Dim rgx As New Regex("[^0-9]")
        integer_as_string = rgx.Replace(integer_as_string, "")

        Dim y As Integer
        ' When no digits remain, or the digits exceed the Integer range, TryParse fails and leaves
        ' y at 0, so the filter then also matches rows whose DayOff or HoursOff is 0.
        Integer.TryParse(integer_as_string, y)
        ' Wraps [, ], * and % in brackets so DataView LIKE treats them literally, and doubles
        ' single quotes so the text cannot close the string literal. Example: 50% O'Neil becomes
        ' 50[%] O''Neil.
        Dim strLikeSearch As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        ' Each text column is matched as a substring and the numeric columns are tested for
        ' equality with y; any single condition keeps a row.
        dvResult.RowFilter = "EmployeeName LIKE '%" & strLikeSearch & "%'" &
                       " Or TimeOffTypeName LIKE '%" & strLikeSearch & "%'" &
                       " Or Description LIKE '%" & strLikeSearch & "%'" &
                       " Or DayOff in (" & y & ")" &
                       " Or HoursOff in (" & y & ")" &
                       " Or StartDate LIKE '%" & strLikeSearch & "%'" &
                       " Or EndDate LIKE '%" & strLikeSearch & "%'"
        Return dvResult

    End Function

    ''' <summary>
    ''' Non-empty text uses the search overload; an empty box rebinds the sorted, unfiltered list.
    ''' Text made only of spaces counts as non-empty.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strText As String = txtSearch.Text.ToString()
        If strText.Length > 0 Then
            Grd.DataSource() = BindGrid(strText)
        Else
            Grd.DataSource() = BindGrid()
        End If
        Grd.DataBind()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Renders the query result as HTML table markup through a throwaway DataGrid and sends it
    ''' under a Word content type and a .doc name; the data is bound straight from the query,
    ''' without VerifySequence.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        ' Clears any buffered page output so the file contains only the grid markup.
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dgGrid As New System.Web.UI.WebControls.DataGrid
                Try
                    dgGrid.DataSource = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString(),
                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                               "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dgGrid.DataBind()
                dgGrid.RenderControl(hw)
                objResponse.Write(sw.ToString())
                ' End stops the request so the page's own markup is not appended to the download.
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same as the Word export apart from the content type and the .xls file name; the spreadsheet
    ''' application opens the HTML table.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dgGrid As New System.Web.UI.WebControls.DataGrid
                Try
                    dgGrid.DataSource = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString(),
                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                               "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dgGrid.DataBind()
                dgGrid.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML table and converts it to PDF with iTextSharp's HTMLWorker, writing the
    ''' document straight into the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dgGrid As New System.Web.UI.WebControls.DataGrid
                Try
                    dgGrid.DataSource = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString(),
                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                               "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dgGrid.DataBind()
                dgGrid.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                ' A4 page with 10-point left, right and top margins and no bottom margin.
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open so that content parsed afterwards
                ' reaches the output stream.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                ' Parses the rendered table into the open document; Close then finishes the PDF on
                ' the stream before End stops the page.
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV by hand from the export column list: a header line of column names, then one
    ''' line per row, each ended by CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        ' Buffered output lets the Clear above and the Flush below decide exactly what is sent.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dtCSV As New DataTable

        Dim sb As New StringBuilder()


        Try
            dtCSV = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString(),
                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                                "", "", "", "", "", strFieldWithoutId, strJoin)
            VerifySequence(dtCSV)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For i = 0 To dtCSV.Columns.Count - 1

            ' Each name is followed by a comma, so the header line ends with a trailing comma;
            ' data lines do the same.
            sb.Append(dtCSV.Columns(i).ColumnName + ",")
        Next
        sb.Append(vbCr & vbLf)
        For i = 0 To dtCSV.Rows.Count - 1
            For j = 0 To dtCSV.Columns.Count - 1

                ' Every value is quoted and inner quotes are doubled, so commas and quotes inside
                ' values survive. Example: He said "yes" becomes "He said ""yes""",. A DBNull
                ' becomes an empty quoted field.
                sb.Append("""" & dtCSV.Rows(i)(j).ToString().Replace("""", """""") & """,")
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Sends the approval email only when the account has that notification enabled; the message is
    ''' handed to TTS.eLib.Process with an XML parameter block carrying the name, dates and hours.
    ''' </summary>
    Private Sub SendEmailApproved(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dtStartDate As DateTime,
                               ByVal dtEndDate As DateTime, ByVal dcHoursOff As Decimal)
        Dim objEmailTemplate As New TTS.EmailNotificationAccounts
        If objEmailTemplate.IsEmailNotificationSend("fed571c2-2c4a-41d3-9667-1f1868736d65", Session("ses_objEmployee").AccountId.ToString()) Then
            Dim objOutgoingMessage As TTS.OutgoingMessage
            Dim strParameterString As String

            Try
                objOutgoingMessage = New TTS.OutgoingMessage
                strParameterString = "<Parameter>"

                objOutgoingMessage.EmailTemplateId = New Guid("fed571c2-2c4a-41d3-9667-1f1868736d65")
                objOutgoingMessage.RecipientId = gudEmployeeId
                objOutgoingMessage.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                ' Send time is the server's current time converted to the session employee's time
                ' zone, looked up by its system id; an unknown id throws and leads to the error
                ' page.
                objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Date.Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' Only the name is XML-escaped; the dates and the decimal are concatenated with
                ' the current culture's default formatting.
                strParameterString = strParameterString & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                strParameterString = strParameterString & "<From>" & dtStartDate & "</From>"
                strParameterString = strParameterString & "<To>" & dtEndDate & "</To>"
                strParameterString = strParameterString & "<Hours>" & dcHoursOff & "</Hours>"
                objOutgoingMessage.ParameterString = strParameterString & "</Parameter>"

                TTS.eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString(), False, "", False)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same as SendEmailApproved but with a different template id checked and set; the recipient,
    ''' recipient type and parameter block are built identically.
    ''' </summary>
    Private Sub SendEmailRejected(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dtStartDate As DateTime,
                               ByVal dtEndDate As DateTime, ByVal dcHoursOff As Decimal)
        Dim objEmailTemplate As New TTS.EmailNotificationAccounts
        If objEmailTemplate.IsEmailNotificationSend("8d7249ca-24a2-45f6-ae91-d81e1d0deb6c", Session("ses_objEmployee").AccountId.ToString()) Then
            Dim objOutgoingMessage As TTS.OutgoingMessage
            Dim strParameterString As String

            Try
                objOutgoingMessage = New TTS.OutgoingMessage
                strParameterString = "<Parameter>"

                objOutgoingMessage.EmailTemplateId = New Guid("8d7249ca-24a2-45f6-ae91-d81e1d0deb6c")
                objOutgoingMessage.RecipientId = gudEmployeeId
                objOutgoingMessage.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Date.Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                strParameterString = strParameterString & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                strParameterString = strParameterString & "<From>" & dtStartDate & "</From>"
                strParameterString = strParameterString & "<To>" & dtEndDate & "</To>"
                strParameterString = strParameterString & "<Hours>" & dcHoursOff & "</Hours>"
                objOutgoingMessage.ParameterString = strParameterString & "</Parameter>"

                TTS.eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString(), False, "", False)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Handles every row on the current grid page that has Approved or Rejected chosen; rows with
    ''' neither are skipped, and rows on other pages are not seen.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click

        For i As Integer = 0 To Grd.Rows.Count - 1
            Dim objEmployeeTimeOffAproval As New TTS.EmployeeTimeOffAproval
            Dim IsCheckedApproved As Boolean
            Dim IsCheckedRejected As Boolean
            Dim strComments As String = ""
            Dim strEmployeeTimeOffId As String = ""
            Dim strEmployeeTimeOffAprovalId As String

            ' The approval id comes from a label in the row, which is why strField must keep
            ' EmployeeTimeOffAprovalId.
            strEmployeeTimeOffAprovalId = CType(Grd.Rows(i).FindControl("labEmployeeTimeOffAprovalId"), Label).Text
            IsCheckedApproved = CType(Grd.Rows(i).FindControl("rbApproved"), RadioButton).Checked
            IsCheckedRejected = CType(Grd.Rows(i).FindControl("rbRejected"), RadioButton).Checked
            strComments = CType(Grd.Rows(i).FindControl("txtApprovalComment"), TextBox).Text

            ' If both radio buttons were checked, the approved branch wins everywhere below, since
            ' each test checks IsCheckedApproved first.
            If IsCheckedApproved Or IsCheckedRejected Then

                Try
                    Dim IsSaved As Boolean = False
                    objEmployeeTimeOffAproval = objEmployeeTimeOffAprovals.GetById(strEmployeeTimeOffAprovalId)
                    strEmployeeTimeOffId = objEmployeeTimeOffAproval.EmployeeTimeOffId.ToString
                    ' Tries sequences 1 to 5 in order and stops at the first that updates at least
                    ' one approval of this request assigned to the current employee. Example:
                    ' nothing at sequence 1 but one row at 2, so that row is saved and 3 to 5 are
                    ' never queried. Rows above 5 are never saved here.
                    IsSaved = SaveEmployeeTimeOffAprovalBySequence(objEmployeeTimeOffAproval, IsCheckedApproved, IsCheckedRejected, strComments, 1)
                    If Not IsSaved Then
                        IsSaved = SaveEmployeeTimeOffAprovalBySequence(objEmployeeTimeOffAproval, IsCheckedApproved, IsCheckedRejected, strComments, 2)
                    End If
                    If Not IsSaved Then
                        IsSaved = SaveEmployeeTimeOffAprovalBySequence(objEmployeeTimeOffAproval, IsCheckedApproved, IsCheckedRejected, strComments, 3)
                    End If
                    If Not IsSaved Then
                        IsSaved = SaveEmployeeTimeOffAprovalBySequence(objEmployeeTimeOffAproval, IsCheckedApproved, IsCheckedRejected, strComments, 4)
                    End If
                    If Not IsSaved Then
                        IsSaved = SaveEmployeeTimeOffAprovalBySequence(objEmployeeTimeOffAproval, IsCheckedApproved, IsCheckedRejected, strComments, 5)
                    End If

                    If IsSaved Then
                        Dim arrListEmployeeTimeOffApproval As New ArrayList
                        ' Re-queries the request's approvals without the approver filter and with
                        ' 0 as the last argument; only when this returns nothing does the request
                        ' itself get a final status.
                        arrListEmployeeTimeOffApproval = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovals(True, "", strEmployeeTimeOffId, "",
                                                                                                               #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                                                               #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                                                               "", "", "", "", "", 0)
                        If arrListEmployeeTimeOffApproval.Count = 0 Then
                            Dim objEmployeeTimeOff As New TTS.EmployeeTimeOff
                            objEmployeeTimeOff = objEmployeeTimeOffs.GetById(strEmployeeTimeOffId)

                            If IsCheckedApproved Then
                                ' The request receives the same status id that
                                ' SaveEmployeeTimeOffAprovalBySequence wrote to the approval row,
                                ' with a change time in the employee's time zone.
                                objEmployeeTimeOff.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                objEmployeeTimeOff.StatusChangeDate = TimeZoneInfo.ConvertTime(Date.Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            ElseIf IsCheckedRejected Then
                                objEmployeeTimeOff.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                objEmployeeTimeOff.StatusChangeDate = TimeZoneInfo.ConvertTime(Date.Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            End If

                            ' Modifier and modification time are set for either decision, and the
                            ' request is saved before any email or balance change.
                            objEmployeeTimeOff.ModifyById = Session("ses_objEmployee").EmployeeId
                            objEmployeeTimeOff.ModificationDate = TimeZoneInfo.ConvertTime(Date.Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            objEmployeeTimeOffs.Save(objEmployeeTimeOff, False, True)

                            If IsCheckedApproved Then
                                ' The email goes to the request's employee; approval also adjusts
                                ' the balance records, while rejection only sends the email.
                                SendEmailApproved(objEmployeeTimeOffAproval.EmployeeTimeOff.EmployeeId, objEmployeeTimeOffAproval.ApprovedBy.FullName, objEmployeeTimeOff.StartDate, objEmployeeTimeOff.EndDate, objEmployeeTimeOff.HoursOff)
                                UpdateEmployeeTimeOffStatus(objEmployeeTimeOff)
                            ElseIf IsCheckedRejected Then
                                SendEmailRejected(objEmployeeTimeOffAproval.EmployeeTimeOff.EmployeeId, objEmployeeTimeOffAproval.ApprovedBy.FullName, objEmployeeTimeOff.StartDate, objEmployeeTimeOff.EndDate, objEmployeeTimeOff.HoursOff)
                            End If
                        End If
                        ' Set inside the row loop, so one successful save in any row shows the
                        ' message.
                        lblupdate.Visible = True
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

            End If

        Next

        ' Rebinds from a fresh unsorted query so the grid reflects the decisions just saved.
        DataGrid()
    End Sub

    ''' <summary>
    ''' Loads this request's approvals at the given sequence that are assigned to the session
    ''' employee, stamps each with the decision, the session employee and the comment, and saves it.
    ''' Returns True when at least one row was saved, False for an empty result.
    ''' </summary>
    Private Function SaveEmployeeTimeOffAprovalBySequence(ByVal objEmployeeTimeOffAproval As TTS.EmployeeTimeOffAproval,
                                                          ByVal IsCheckedApproved As Boolean, ByVal IsCheckedRejected As Boolean,
                                                          ByVal strComments As String, ByVal intSequence As Integer) As Boolean
        Dim arrList As New ArrayList
        Dim boolIsSaved As Boolean = False

        Try
            arrList = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovals(True, "", objEmployeeTimeOffAproval.EmployeeTimeOffId.ToString(),
                                                                            Session("ses_objEmployee").EmployeeId.ToString(),
                                                                            #1/1/1900#, "", #1/1/1900#, "", "ac0122d5-3eb2-4d37-adc4-ec6210805968",
                                                                            #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(),
                                                                            "", "", "", "", "", intSequence)

            ' The For Each reuses the parameter variable, so inside the loop it refers to each
            ' fetched row; the caller's own reference is unchanged because the parameter is ByVal.
            For Each objEmployeeTimeOffAproval In arrList
                If IsCheckedApproved Then
                    objEmployeeTimeOffAproval.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                    objEmployeeTimeOffAproval.ApprovedOn = TimeZoneInfo.ConvertTime(Date.Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objEmployeeTimeOffAproval.ApprovedById = Session("ses_objEmployee").EmployeeId
                ElseIf IsCheckedRejected Then
                    objEmployeeTimeOffAproval.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                    objEmployeeTimeOffAproval.RejectedOn = TimeZoneInfo.ConvertTime(Date.Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objEmployeeTimeOffAproval.RejectedById = Session("ses_objEmployee").EmployeeId
                End If
                ' The comment is set for both decisions, empty text included.
                objEmployeeTimeOffAproval.Comments = strComments
                objEmployeeTimeOffAprovals.Save(objEmployeeTimeOffAproval, False, True)

                boolIsSaved = True

            Next

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Return boolIsSaved
    End Function

    ''' <summary>
    ''' Moves the request's hours from Available to Consumed on each balance record matching the
    ''' employee and time-off type. Example: Available 40, Consumed 8 and HoursOff 16 give Available
    ''' 24, Consumed 24. No matching record means no change; several matching records all receive
    ''' it.
    ''' </summary>
    Private Sub UpdateEmployeeTimeOffStatus(objEmployeeTimeOff As TTS.EmployeeTimeOff)

        Dim objEmployeeTimeOffStatuss As New TTS.EmployeeTimeOffStatuss
        Dim objEmployeeTimeOffStatus As TTS.EmployeeTimeOffStatus
        Dim arrEmployeeTimeOffStatuss As New ArrayList


        Try
            arrEmployeeTimeOffStatuss = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatuss(True, "", objEmployeeTimeOff.EmployeeId.ToString(), objEmployeeTimeOff.TimeOffTypeId.ToString, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")
            For Each objEmployeeTimeOffStatus In arrEmployeeTimeOffStatuss
                objEmployeeTimeOffStatus.Consumed += objEmployeeTimeOff.HoursOff
                objEmployeeTimeOffStatus.Available -= objEmployeeTimeOff.HoursOff
                objEmployeeTimeOffStatuss.Save(objEmployeeTimeOffStatus, False, True)
            Next

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
End Class
