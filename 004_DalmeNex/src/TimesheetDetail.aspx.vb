' Lists the signed-in employee's timesheet periods in a paged, sortable, searchable grid and
' exports the same rows as Word, Excel, PDF or CSV downloads. Every data path calls
' GetTimesheetDataTable with the session's employee and account ids plus the column and join
' arrays held in the fields, so the query runs again on each bind instead of reusing earlier
' results. The sort column and direction persist across postbacks in ViewState. The search text
' lives only in the text box, and paging or sorting clears it. Each grid bind is followed by
' FixDefaultDateValueBug, which edits the rendered cells after binding.
Imports System.Web.UI
Imports System.IO
Imports System.Data
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.Text
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports iTextSharp.text.html.simpleparser

Partial Public Class TimesheetDetail
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objTimesheet As New TTS.Timesheet
    Dim objTimesheets As New TTS.Timesheets
    Dim objTimesheetDetails As New TTS.TimesheetDetails
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared by the grid paths: DataGrid and both BindGrid overloads overwrite it with a fresh
    ''' query result, and the CSV export uses its own local table instead.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Columns for the on-screen grid. Each date goes through CONVERT style 107 and LEFT(...,12),
    ''' which yields the twelve-character "Mon dd, yyyy" text, so the grid shows and searches dates
    ''' as strings. Period joins the start and end texts with " - ".
    ''' </summary>
    Dim strField() As String = {"tblTimesheet.TimesheetId", "(LEFT(CONVERT(VARCHAR,tblTimesheet.StartDate, 107), 12) + ' - ' + LEFT(CONVERT(VARCHAR,tblTimesheet.EndDate, 107), 12) ) as Period", "tblTimesheet.TotalHours", "tblStatus.Name as StatusName", "LEFT(CONVERT(VARCHAR,tblTimesheetDetailApproval.ApprovedOn, 107), 12) as ApprovedOn", "LEFT(CONVERT(VARCHAR,tblTimesheetDetailApproval.RejectionOn, 107), 12) as RejectedOn", "LEFT(CONVERT(VARCHAR,tblTimesheet.SubmittedOn, 107), 12) as SubmittedOn"}
    ''' <summary>
    ''' Same columns without TimesheetId, used by every export so downloads carry no row key.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"(LEFT(CONVERT(VARCHAR,tblTimesheet.StartDate, 107), 12) + ' - ' + LEFT(CONVERT(VARCHAR,tblTimesheet.EndDate, 107), 12) ) as Period", "tblTimesheet.TotalHours", "tblStatus.Name as StatusName", "LEFT(CONVERT(VARCHAR,tblTimesheetDetailApproval.ApprovedOn, 107), 12) as ApprovedOn", "LEFT(CONVERT(VARCHAR,tblTimesheetDetailApproval.RejectionOn, 107), 12) as RejectedOn", "LEFT(CONVERT(VARCHAR,tblTimesheet.SubmittedOn, 107), 12) as SubmittedOn"}
    ''' <summary>
    ''' Outer joins keep timesheets that have no status or approval row, and those columns then come
    ''' back null. The approval rows are grouped per timesheet (latest approval and rejection
    ''' dates), so a timesheet with several approval rows appears once.
    ''' </summary>
    Dim strJoin() As String = {"LEFT OUTER JOIN tblStatus on tblTimesheet.StatusId = tblStatus.StatusId", " LEFT OUTER JOIN (SELECT TimesheetId, MAX(ApprovedOn) AS ApprovedOn, MAX(RejectionOn) AS RejectionOn FROM tblTimesheetDetailApproval GROUP BY TimesheetId) tblTimesheetDetailApproval ON tblTimesheet.TimesheetId = tblTimesheetDetailApproval.TimesheetId"}

    ''' <summary>
    ''' On every request it sends a caller with no session object type to Login.aspx, loads the user
    ''' controls and preferences, and registers the responsive-table script. Grid setup and the
    ''' first bind run only on the initial GET.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' REDIRECT TO LOGIN IF NOT LOGIN
        If Session("ses_object_type") Is Nothing Then Response.Redirect("Login.aspx") : Response.End()


        ' LOAD NEEDED USER CONTROLS
        LoadTag()

        'JS for responsive tables
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Preferences are fetched on every request by the session account id. Only the first load
        ' uses them, to set the page size.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' FIRST TIME LOADING STUFF
        If Not IsPostBack Then
            ' Set before the first DataBind so paging uses the account's preferred size from the
            ' start.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With tagNavigation
                .AddLink("My Timesheet Sheet", "Timesheet.aspx")
                .AddLink("Timesheet Period List", "TimesheetDetail.aspx")
            End With
            Dim tagMenu As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            tagMenu.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            tagMenu.strMenuItem = "My Timesheet"
            ' The initial bind applies no sort and no search because ViewState holds no sort
            ' expression yet.
            DataGrid()
        End If

    End Sub

    ''' <summary>
    ''' Looks up the start, header and form user controls by id and sets file privileges and the
    ''' same heading text. A missing control would make its CType return Nothing and the member
    ''' access would fail.
    ''' </summary>
    Private Sub LoadTag()
        ' LOADING USER CONTROLS
        Dim tagHeader As HeaderTag
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()
        tagHeader = CType(Me.Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = "Timesheet Period List "

        Dim tagFormC As FormTagC = CType(Me.Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = "Timesheet Period List "

    End Sub

    ''' <summary>
    ''' After a bind, it blanks cells 4, 5 and 6 of each visible row whose text equals the given
    ''' default date string. It works on rendered cell text, so it must run after every DataBind,
    ''' and it only touches rows on the current page.
    ''' </summary>
    Public Sub FixDefaultDateValueBug()
        For i As Integer = 0 To Grd.Rows.Count - 1
            If Grd.Rows(i).Cells(4).Text = "Jan 01, 1900" Then
                Grd.Rows(i).Cells(4).Text = ""
            End If
            If Grd.Rows(i).Cells(5).Text = "Jan 01, 1900" Then
                Grd.Rows(i).Cells(5).Text = ""
            End If
            If Grd.Rows(i).Cells(6).Text = "Jan 01, 1900" Then
                Grd.Rows(i).Cells(6).Text = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads all timesheets for the session employee and binds them unsorted. If the query fails,
    ''' the exception goes into the session and Response.Redirect ends the request, so the bind
    ''' below never runs with a partial table.
    ''' </summary>
    Private Sub DataGrid()

        Try
            dt = objTimesheets.GetTimesheetDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , strField, strJoin, "")

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        FixDefaultDateValueBug()

        ' An empty result leaves the grid with no rows, so the label shows the no-record text
        ' instead.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Timesheet Sheet found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging

        Dim strId As String = ""
        ' The grid's data key for the chosen row is the timesheet id, passed on to the editor page
        ' in the query string.
        strId = Grd.DataKeys(e.NewSelectedIndex).Value.ToString

        Response.Redirect("Timesheet.aspx?TimesheetId=" + strId)
    End Sub

    ''' <summary>
    ''' Rebinding uses the unfiltered, sorted BindGrid and then clears the search box, so the box
    ''' never shows a term that the visible page no longer applies.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        FixDefaultDateValueBug()
        txtSearch.Text = ""

    End Sub

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the column that is already sorted flips between " ASC" and " DESC", and a new
        ' column always starts ascending. For example, clicking TotalHours twice sorts "TotalHours
        ' ASC" and then "TotalHours DESC".
        If ViewState("sortExpr") = e.SortExpression Then

            If ViewState("sortExprType") IsNot Nothing Then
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
        FixDefaultDateValueBug()
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Requeries the table and wraps it in a DataView sorted by the ViewState expression, or
    ''' returns the default view when no column has been sorted yet.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim DV As New DataView

        Try
            dt = objTimesheets.GetTimesheetDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , strField, strJoin, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then

            DV = New DataView
            DV.Table = dt
            ' The direction values carry a leading space, so concatenating them gives a valid sort
            ' string such as "Period ASC".
            DV.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            DV = dt.DefaultView

        End If
        Return DV
    End Function

    ''' <summary>
    ''' Requeries and filters the rows by the search text across all display columns. The view is
    ''' given an empty sort, so search results ignore any stored column sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim DV As New DataView

        Try
            dt = objTimesheets.GetTimesheetDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , strField, strJoin, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        DV = New DataView
        DV.Table = dt
        DV.Sort = String.Empty


        Dim numResults As String = strSearch
        Dim rgx As New Regex("[^0-9]")
        numResults = rgx.Replace(numResults, "")
        Dim numRes As Integer
        Integer.TryParse(numResults, numRes)

        ' Wraps [, ], * and % in brackets so RowFilter treats them as literal characters, and
        ' doubles single quotes so the text stays inside the quoted pattern. For example, 50%
        ' becomes 50[%] and O'Hara becomes O''Hara.
        Dim strFilterValue As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        ' A row matches when any listed column contains the escaped text anywhere, because the
        ' text is wrapped in % on both sides.
        DV.RowFilter = "Period LIKE '%" & strFilterValue & "%' Or TotalHours LIKE '%" & strFilterValue & "%' Or StatusName LIKE '%" & strFilterValue & "%' Or  ApprovedOn LIKE '%" & strFilterValue & "%' Or RejectedOn LIKE '%" & strFilterValue & "%' Or SubmittedOn LIKE '%" & strFilterValue & "%'"

        Return DV
    End Function

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString

        ' An empty box falls back to the plain sorted bind, so Search with no text restores the
        ' full list.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        FixDefaultDateValueBug()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Timesheet.aspx")
    End Sub

    ''' <summary>
    ''' Renders a fresh DataGrid as HTML and sends it with a Word content type and a .doc attachment
    ''' name. The page's own grid, paging and search are not used, so the export always holds every
    ''' timesheet for the session employee.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click

        ' The local Response shadows the page property with the current context's response, and
        ' all header and body writes below go through it.
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dg As New DataGrid()

                Try

                    dg.DataSource = objTimesheets.GetTimesheetDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , strFieldWithoutId, strJoin, "")

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try


                dg.DataBind()
                dg.RenderControl(hw)

                Response.Write(sw.ToString())
                ' Response.End stops page processing so no page markup follows the exported HTML.
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, sent with an Excel content type and a .xls
    ''' attachment name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click

        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dg As New DataGrid()

                Try

                    dg.DataSource = objTimesheets.GetTimesheetDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , strFieldWithoutId, strJoin, "")
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try


                dg.DataBind()
                dg.RenderControl(hw)

                Response.Write(sw.ToString())
                Response.End()
            End Using
        End Using

    End Sub


    ''' <summary>
    ''' Renders the grid to HTML and then converts that HTML to PDF with iTextSharp's HTMLWorker,
    ''' streaming it straight to the response.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click

        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                Try

                    dg.DataSource = objTimesheets.GetTimesheetDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , strFieldWithoutId, strJoin, "")
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try


                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                ' An A4 page with margins of 10 points left, right and top, and none at the
                ' bottom.
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached to the output stream before Open. Close then flushes
                ' the finished PDF into the response before End.
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.End()
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Builds the CSV text by hand from the export columns, buffering the response so the headers
    ''' and body go out together on Flush.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New DataTable
        Dim sb As New StringBuilder

        Try
            dt = objTimesheets.GetTimesheetDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString, , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , strFieldWithoutId, strJoin, "")


        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The header row writes each column name followed by a comma, so every line ends with a
        ' trailing separator. Lines end with CR LF.
        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)

        ' Every value is quoted and embedded quotes are doubled. For example, the value 8 "half"
        ' is written as "8 ""half""", with a comma after it.
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append("""" & dt.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Add and Back both open Timesheet.aspx with no TimesheetId in the query string.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Response.Redirect("Timesheet.aspx")
    End Sub
End Class
