' An ASP.NET page that lists invoice timesheet rows for the signed-in employee's account in a
' paged, sortable and searchable grid, and offers the same rows as Word, Excel, PDF or CSV
' downloads. Every data path calls GetInvoiceTimesheetDataTable with the same fixed arguments and
' strJoin. The grid and the CSV export pass strField, while the Word, Excel and PDF exports pass
' strFieldWithoutId. Page_Load checks the session, sets up the page tags and preferences, and
' binds the grid only on the first request. Later postbacks rebuild the data through BindGrid,
' which keeps the sort column and direction in ViewState. Selecting a row looks up the timesheet
' by its data key and redirects to the invoice edit page for that row's invoice.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Web.UI
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.Text
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser


Public Class InvoiceTimesheet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load by the account's stored preferences, whose PageSize sets the grid page
    ''' size on the first request.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objInvoiceTimesheet As New TTS.InvoiceTimesheet
    Dim objInvoiceTimesheets As New TTS.InvoiceTimesheets
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Refilled by DataGrid and both BindGrid overloads on each request that needs data, because a
    ''' new page instance is created per request.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' The aliases Date, EmployeeName, InvoiceDate, BillingRate, TotalHours and Billed are the
    ''' column names that the search RowFilter in BindGrid(strSearch) refers to, so renaming an
    ''' alias breaks the search. Dates use CONVERT style 106 and come back as text, not date values.
    ''' </summary>
    Dim strField() As String = {"dbo.tblInvoiceTimesheet.InvoiceTimesheetId", _
                                "LEFT(CONVERT(Varchar, dbo.tblInvoiceTimesheet.TimesheetDate, 106), 12) AS Date", _
                                "dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName", _
                                "dbo.tblProject.ProjectName", _
                                "dbo.tblTask.TaskName", _
                                " dbo.tblInvoice.InvoiceNo", _
                                "LEFT(CONVERT(Varchar, dbo.tblInvoice.InvoiceDate, 106), 12) AS InvoiceDate", _
                                "dbo.tblInvoice.PONumber", _
                                "dbo.tblInvoiceTimesheet.BillingRate AS BillingRate", _
                                "dbo.tblInvoiceTimesheet.ActualHours AS TotalHours", _
                                "dbo.tblTask.Billable AS Billed"}


    ''' <summary>
    ''' The same column list without InvoiceTimesheetId, used by the Word, Excel and PDF exports so
    ''' the key column is not rendered. BillingRate has no alias here but still yields a column of
    ''' that name.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"LEFT(CONVERT(Varchar, dbo.tblInvoiceTimesheet.TimesheetDate, 106), 12) AS Date", _
                                         "dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName", _
                                         "dbo.tblProject.ProjectName", _
                                         "dbo.tblTask.TaskName", _
                                         " dbo.tblInvoice.InvoiceNo", _
                                         "LEFT(CONVERT(Varchar, dbo.tblInvoice.InvoiceDate, 106), 12) AS InvoiceDate", _
                                         "dbo.tblInvoice.PONumber", _
                                         "dbo.tblInvoiceTimesheet.BillingRate", _
                                         "dbo.tblInvoiceTimesheet.ActualHours AS TotalHours", _
                                         "dbo.tblTask.Billable AS Billed"}

    ''' <summary>
    ''' Each fragment ends with LEFT OUTER JOIN, and the next fragment supplies its table, so the
    ''' elements must stay in this order. Left joins keep a timesheet row even when its employee,
    ''' project, task or invoice is missing; those columns then come back null.
    ''' </summary>
    Dim strJoin() As String = {" LEFT JOIN  dbo.tblEmployee ON dbo.tblInvoiceTimesheet.EmployeeId = dbo.tblEmployee.EmployeeId LEFT OUTER JOIN", _
                               "dbo.tblProject ON dbo.tblInvoiceTimesheet.ProjectId = dbo.tblProject.ProjectId LEFT OUTER JOIN", _
                               "dbo.tblTask ON dbo.tblInvoiceTimesheet.TaskId = dbo.tblTask.TaskId LEFT OUTER JOIN", _
                                "dbo.tblInvoice ON dbo.tblInvoiceTimesheet.InvoiceId = dbo.tblInvoice.InvoiceId"}
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    
        ' With no session object type the user is sent to the login page, and Response.End stops
        ' the rest of the page from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on every request, postbacks included, so privileges and headers are applied before
        ' any handler runs.
        LoadTag()

        ' Registered on each load so the client-side table setup runs again after every postback.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(System.String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())

            If Not IsPostBack Then
            ' Set only on the first request; the GridView keeps its page size in view state after
            ' that.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavigation

                .AddLink("Invoice Timesheet", "InvoiceTimesheet.aspx")

            End With

            Dim tagMenu As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Billing Invoice"
                .strMenuSub = "Invoice Timesheet"
            End With
            ' The first request binds the full, unsorted and unfiltered data.
            DataGrid()
        End If

    End Sub

    Private Sub LoadTag()

        Dim tagStartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        With tagStartTags
            .SetFilePrivileges()
        End With

        Dim tagHeader As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        With tagHeader
            .strHeader = "Invoice Timesheet"
        End With

        Dim tagFormC As FormTagC = DirectCast(Page.FindControl("tagFormC"), FormTagC)
        With tagFormC
            .strHeader = "Invoice Timesheet"

        End With
    End Sub

    ''' <summary>
    ''' Because this method is named DataGrid, the export handlers must spell out
    ''' System.Web.UI.WebControls.DataGrid in full to create the control.
    ''' </summary>
    Private Sub DataGrid()


        Try
            dt = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", "", "", "", "", 0, 0, 0, 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", #1/1/1900#, "", "", "", "", "", "", "", "", strField, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            ' Redirect ends the request, so on failure the binding below never runs with an empty
            ' table.
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result shows the message label instead of leaving a blank area.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No InvoiceTimesheet found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The grid's data key for the chosen row is the timesheet id. It is looked up again to get
        ' its InvoiceId, and the redirect ends the request before the selection completes.
        Dim strInvoiceId As String = objInvoiceTimesheets.GetById(Grd.DataKeys(e.NewSelectedIndex).Value.ToString).InvoiceId.ToString

        Response.Redirect("InvoiceEdit.aspx?InvoiceId=" + strInvoiceId)
    End Sub

    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        
        ' Paging rebinds the full data with the current sort but no search filter. Clearing the
        ' box keeps its text in step with the unfiltered rows shown.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""

    End Sub

    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting

        ' Clicking the same header flips the direction; a new header starts ascending. For
        ' example, ProjectName gives ASC, ProjectName again gives DESC, then Date gives ASC. The
        ' leading space is required because the direction is appended straight to the column name.
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not Me.ViewState("sortExprType") Is Nothing Then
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
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Refetches the data and applies the stored sort, if any, through a new DataView over the
    ''' fresh table.
    ''' </summary>
    Private Function BindGrid() As DataView

        Dim dvResults As New DataView

        Try
            dt = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", "", "", "", "", 0, 0, 0, 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", #1/1/1900#, "", "", "", "", "", "", "", "", strField, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Me.ViewState("sortExpr") IsNot Nothing Then

            dvResults = New DataView

            dvResults.Table = dt

            ' Forms, for example, "Date DESC". Because Date is text, sorting is alphabetical, so
            ' "01 Feb 2020" sorts before "15 Jan 2020".
            dvResults.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")

        Else

            dvResults = dt.DefaultView

        End If

        Return dvResults

    End Function

    ''' <summary>
    ''' Refetches the data and returns a view filtered by the search text, ignoring any stored sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView

        Dim dvResults As New DataView

        Try
            dt = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", "", "", "", "", 0, 0, 0, 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", #1/1/1900#, "", "", "", "", "", "", "", "", strField, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dvResults = New DataView

        dvResults.Table = dt

        ' Results come back in data order even if a column header was sorted earlier.
        dvResults.Sort = String.Empty


        Dim str = strSearch

        Dim reg As New Regex("[^0-9]")
        str = reg.Replace(str, "")


        Dim len As Integer
        Integer.TryParse(str, len)

        ' Quotes are doubled and the characters [ ] * % are wrapped in brackets so the RowFilter
        ' treats them as literals. For example, O'Neil 50% becomes O''Neil 50[%].
        Dim strFilterValue As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")

        ' A row matches when the text appears anywhere in any of the ten listed columns; each name
        ' must match a column name produced by strField.
        dvResults.RowFilter = "InvoiceDate LIKE '%" + strFilterValue + "%' Or ProjectName LIKE '%" + strFilterValue + "%' Or InvoiceNo LIKE '%" + strFilterValue + "%' Or EmployeeName LIKE '%" + strFilterValue + "%' Or TaskName LIKE '%" + strFilterValue + "%' Or Date LIKE '%" + strFilterValue + "%' Or PONumber LIKE '%" + strFilterValue + "%' Or BillingRate LIKE '%" + strFilterValue + "%' Or TotalHours LIKE '%" + strFilterValue + "%' Or Billed LIKE '%" + strFilterValue + "%'"


        Return dvResults


    End Function

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click


        Dim str As String = txtSearch.Text.ToString()

        ' An empty box falls back to the unfiltered view, which keeps any stored sort.
        If str.Length > 0 Then
            Grd.DataSource = BindGrid(str)
        Else
            Grd.DataSource = BindGrid()
        End If


        Grd.DataBind()

    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        ' Opens the invoice edit page with no InvoiceId in the query string.
        Response.Redirect("InvoiceEdit.aspx")
    End Sub

    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click

        Dim objResponse As HttpResponse = HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                ' Exports all rows for the account, regardless of the grid's current page, sort or
                ' search.
                Dim dgGrid As New System.Web.UI.WebControls.DataGrid()
                Try
                    dgGrid.DataSource = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", "", "", "", "", 0, 0, 0, 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", #1/1/1900#, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dgGrid.DataBind()
                dgGrid.RenderControl(hw)

                objResponse.Write(sw.ToString())
                ' End stops the normal page markup from being appended after the exported HTML.
                objResponse.[End]()

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Uses the same HTML rendering as the Word export, sent under an Excel content type and an
    ''' .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click

        Dim objResponse As HttpResponse = HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dgGrid As New System.Web.UI.WebControls.DataGrid()
                Try
                    dgGrid.DataSource = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", "", "", "", "", 0, 0, 0, 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", #1/1/1900#, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dgGrid.DataBind()
                dgGrid.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.[End]()

            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Renders the grid to HTML as the other exports do, then has iTextSharp's HTMLWorker turn it
    ''' into an A4 PDF written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click


        Dim objResponse As HttpResponse = HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dgGrid As New System.Web.UI.WebControls.DataGrid()
                Try
                    dgGrid.DataSource = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", "", "", "", "", 0, 0, 0, 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", #1/1/1900#, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dgGrid.DataBind()
                dgGrid.RenderControl(hw)

                Dim sr As StringReader = New StringReader(sw.ToString())
                ' Margins are left 10, right 10, top 10 and bottom 0 points.
                Dim pdfDoc As Document = New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As HTMLWorker = New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                ' The document must be open before parsing, and Close writes out the finished PDF
                ' before the response ends.
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.[End]()

            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Builds the CSV by hand from strField data, so InvoiceTimesheetId is included as the first
    ''' column.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtEvents As New DataTable
        Dim sb As New StringBuilder()

        Try
            dtEvents = objInvoiceTimesheets.GetInvoiceTimesheetDataTable(True, "", "", "", "", "", 0, 0, 0, 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", #1/1/1900#, "", "", "", "", "", "", "", "", strField, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Header names are written unquoted, and each is followed by a comma, so every line ends
        ' with a trailing comma.
        For k As Integer = 0 To dtEvents.Columns.Count - 1
            'add separator
            sb.Append(dtEvents.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        ' Each value is quoted with inner quotes doubled. For example, He said "hi" is written as
        ' "He said ""hi""", followed by a comma.
        For i As Integer = 0 To dtEvents.Rows.Count - 1
            For k As Integer = 0 To dtEvents.Columns.Count - 1
                'add separator
                sb.Append("""" & dtEvents.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()

    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' Redirecting to this same page causes a fresh GET request, so IsPostBack is false and the
        ' grid reloads from scratch with search and sort reset.
        Response.Redirect("InvoiceTimesheet.aspx")
    End Sub

End Class
