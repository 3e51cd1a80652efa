' Lists the timesheet detail approvals assigned to the signed-in employee or client employee,
' records an approve or reject decision for each row, and exports the list as Word, Excel, PDF or
' CSV. Every grid fill runs the same query, then drops rows whose earlier sequence step is still
' open; paging, sorting and search each re-run that query before shaping a DataView. Saving tries
' sequence levels 1 to 5 until one of the user's approvals is updated. When none matching remain,
' it sets final statuses, queues emails, and updates task progress and rates; a rejection then
' spreads to all of the detail's approvals.
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text.pdf
Imports System.Text.RegularExpressions

''' <summary>
''' Page state lives in fields rebuilt on every request, the ViewState sort keys and the grid's own
''' ViewState; the session object type decides on every path which session object supplies ids,
''' account and time zone.
''' </summary>
Public Class TimesheetApproval
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load by the account's preferences; if the session type matches neither user
    ''' kind, this empty instance stays and its PageSize is what the grid gets on first load.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    ''' <summary>
    ''' Lookup object whose GetById takes an account id as text and returns that account's
    ''' preferences.
    ''' </summary>
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Used by every grid query, every sequence check and every approval save on this page, so one
    ''' instance serves the whole request.
    ''' </summary>
    Dim objTimesheetDetailApprovals As New TTS.TimesheetDetailApprovals
    Dim objTimesheetDetails As New TTS.TimesheetDetails
    Dim objTimesheets As New TTS.Timesheets
    ''' <summary>
    ''' Holds the last query result; DataGrid and both BindGrid overloads overwrite it, and because
    ''' the page object is new on each request it never carries rows from one postback to the next.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' The ids and SequenceOrder are needed by the grid rows and by the sequence check. The aliases
    ''' EmployeeName, TimesheetPeriods and TotalHours are the column names used by the search filter
    ''' and the sort. Renaming any of them breaks search and sort. Style 107 gives "Mon dd, yyyy",
    ''' which is exactly 12 characters, so each period reads start date, dash, end date. Under SQL
    ''' Server's default null handling, NULL hours make the whole total NULL; a NULL middle
    ''' initial is read as empty, so the name stays.
    ''' </summary>
    Private strField As String() = {"dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName", "dbo.tblTimesheetDetail.BillableHours", "dbo.tblTimesheetDetailApproval.TimesheetDetailId", "dbo.tblTimesheetDetail.NonBillableHours", "LEFT(CONVERT(VARCHAR, dbo.tblTimesheet.StartDate, 107), 12) + ' - ' + LEFT(CONVERT(VARCHAR, dbo.tblTimesheet.EndDate, 107), 12) AS TimesheetPeriods", "dbo.tblTimesheetDetailApproval.TimesheetDetailApprovalId", "dbo.tblTimesheetDetail.BillableHours + dbo.tblTimesheetDetail.NonBillableHours AS TotalHours", "dbo.tblTimesheetDetailApproval.TimesheetId", "dbo.tblTimesheetDetailApproval.SequenceOrder"}
    ''' <summary>
    ''' Export column list: the strField expressions without the id and SequenceOrder columns, so
    ''' downloaded files show only name, hours and period. Keep its aliases in step with strField
    ''' when either changes.
    ''' </summary>
    Private strFieldWithoutId As String() = {"dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName", "dbo.tblTimesheetDetail.BillableHours", "dbo.tblTimesheetDetail.NonBillableHours", "LEFT(CONVERT(VARCHAR, dbo.tblTimesheet.StartDate, 107), 12) + ' - ' + LEFT(CONVERT(VARCHAR, dbo.tblTimesheet.EndDate, 107), 12) AS TimesheetPeriods", "dbo.tblTimesheetDetail.BillableHours + dbo.tblTimesheetDetail.NonBillableHours AS TotalHours"}
    ''' <summary>
    ''' All three joins are left outer, so an approval row is returned even when its detail,
    ''' timesheet or employee is missing; the joined columns then come back NULL and the name and
    ''' period expressions turn NULL with them.
    ''' </summary>
    Private strJoin As String() = {"LEFT OUTER JOIN dbo.tblTimesheetDetail ON dbo.tblTimesheetDetailApproval.TimesheetDetailId = dbo.tblTimesheetDetail.TimesheetDetailId", "LEFT OUTER JOIN dbo.tblTimesheet ON dbo.tblTimesheetDetailApproval.TimesheetId = dbo.tblTimesheet.TimesheetId", "LEFT OUTER JOIN dbo.tblEmployee ON dbo.tblTimesheet.EmployeeId = dbo.tblEmployee.EmployeeId"}

    ''' <summary>
    ''' Load runs before any button or grid event handler, so the session check, tags and
    ''' preferences are in place before a handler reads them.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Without a session object type no user ids can be resolved; Redirect ends the response
        ' here, so nothing below runs for a signed-out visitor.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on every request, postbacks included, so the header tags and the start tag's file
        ' privileges are set on each round trip rather than only on the first view.
        LoadTag()
        ' Registered on every request so that responsive table setup runs again after each render
        ' of the grid.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Preferences come from the account of whichever user kind is signed in; both branches
        ' read AccountId from a different session object but the same lookup.
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objClientEmployee").AccountId.ToString)
        End If
        ' Page size, navigation, menu selection and the first bind happen only on the first
        ' request; on postbacks the grid's ViewState keeps the page size and rendered rows.
        If Not IsPostBack Then
            ' Set once from the account preferences; later page changes keep this size through the
            ' grid's ViewState.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            ' Each FindControl cast assumes the tag exists under that id; if it were missing, the
            ' following member call would throw on Nothing.
            Dim navLinks As NavigationTag = CType(Page.FindControl("tagNavigation"), UserControl)
            navLinks.AddLink("Timesheet Approval", "TimesheetApproval.aspx")
            Dim menuItem As MenuTag = CType(Page.FindControl("tagMenu"), UserControl)
            menuItem.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            menuItem.strMenuItem = "Manage Approval"
            menuItem.strMenuSub = "Timesheet Approval"
            ' First fill of the grid with the approvals that pass the sequence check.
            DataGrid()
        End If
        ' Hidden on every load; btnUpdate_Click runs after Load and shows it again only when a
        ' decision was saved, so the message appears just for the postback that saved.
        lblupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Sets the header text of the two header tags and asks the start tag to apply file privileges
    ''' for this page.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), UserControl)
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), UserControl)
        tagHeader.strHeader = "Timesheet Approval"

        Dim tagFormC As FormTagC = CType(Page.FindControl("tagFormC"), UserControl)
        tagFormC.strHeader = "Timesheet Approval"

    End Sub
    ''' <summary>
    ''' Fetches the approvals for the current user, removes rows that fail the sequence check, binds
    ''' Grd and toggles the empty message. Called on first load and after decisions are saved; it
    ''' ignores any stored sort or search text.
    ''' </summary>
    Private Sub DataGrid()
        Try
            If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                ' The user's EmployeeId and AccountId narrow the query; the fixed id and date
                ' arguments are identical in every grid query on this page, and strField and
                ' strJoin supply the select list and joins.
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
                ' The sequence check for an employee uses ses_objEmployee's account; the client
                ' branch below calls the sibling method instead.
                VerifySequence(dt)
            ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
                VerifySequenceClientEmployee(dt)
            End If
        Catch ex As Exception
            ' Stores the exception for the error page; Redirect ends the request, so the bind
            ' below never runs with a half-filled table.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' If the session type is neither user kind, dt is still the empty table from the field
        ' initializer and the grid binds no rows.
        Grd.DataSource = dt
        Grd.DataBind()

        ' Counted after the sequence filter, so the message also shows when the query returned
        ' rows but all of them were removed by the check.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Timesheet Sheet found)"
        End If
    End Sub

    ''' <summary>
    ''' Removes the rows for which the sequence check returns True (an earlier step is still
    ''' pending), using the employee's account.
    ''' </summary>
    Private Sub VerifySequence(ByRef dtVerifySequence As DataTable)
        ' Indexes are collected first, because removing rows inside the forward loop would shift
        ' the later indexes and skip rows.
        Dim ArrayRemove As New ArrayList
        For i = 0 To dtVerifySequence.Rows.Count - 1
            If objTimesheetDetailApprovals.IsTimesheetSequnceRight(Session("ses_objEmployee").AccountId.ToString, dtVerifySequence.Rows(i)("TimesheetId").ToString, dtVerifySequence.Rows(i)("SequenceOrder")) = True Then
                ArrayRemove.Add(i)
            End If
        Next
        ' Removal runs from the highest collected index down so every earlier index still points
        ' at the right row; marks 1 and 3 remove row 3 first, then row 1.
        For j = ArrayRemove.Count - 1 To 0 Step -1
            dtVerifySequence.Rows.RemoveAt(ArrayRemove(j))
        Next
    End Sub

    ''' <summary>
    ''' Same filtering as VerifySequence, but the sequence check uses the client employee's account
    ''' id.
    ''' </summary>
    Private Sub VerifySequenceClientEmployee(ByRef dtVerifySequence As DataTable)
        Dim ArrayRemove As New ArrayList
        For i = 0 To dtVerifySequence.Rows.Count - 1
            If objTimesheetDetailApprovals.IsTimesheetSequnceRight(Session("ses_objClientEmployee").AccountId.ToString, dtVerifySequence.Rows(i)("TimesheetId").ToString, dtVerifySequence.Rows(i)("SequenceOrder")) = True Then
                ArrayRemove.Add(i)
            End If
        Next
        For j = ArrayRemove.Count - 1 To 0 Step -1
            dtVerifySequence.Rows.RemoveAt(ArrayRemove(j))
        Next
    End Sub
    ''' <summary>
    ''' Paging re-runs the query through BindGrid without a search term, so the new page shows the
    ''' sorted, unfiltered list.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ' Cleared because the rebinding above dropped the search filter, keeping the box
        ' consistent with the rows shown.
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' A repeat click on the same column flips the direction and a new column starts ascending.
    ''' Clicking TotalHours gives "TotalHours ASC", a second click "TotalHours DESC", then
    ''' EmployeeName gives "EmployeeName ASC".
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting

        ' Key and direction live in ViewState across postbacks; the leading space in " ASC" and "
        ' DESC" lets BindGrid append them straight to the column name.
        If ViewState("sortExpr") = e.SortExpression Then
            If ViewState("sortExprType") IsNot Nothing Then
                If ViewState("sortExprType") = " DESC" Then
                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ' Any new column, and the very first sort, starts ascending.
            ViewState("sortExprType") = " ASC"
        End If
        ' Stored after the comparison above, so the next click is compared with this one.
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Re-runs the grid query and the sequence filter, then applies the stored sort if there is
    ''' one; the search text is not applied here.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
                VerifySequence(dt)
            ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
                VerifySequenceClientEmployee(dt)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The stored sort survives postbacks, so paging and empty searches keep the user's last
        ' chosen order.
        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView()
            dv.Table = dt
            ' Produces a sort such as "EmployeeName DESC"; the sort expression must name a column
            ' of dt, which is why the query aliases must stay as they are.
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            ' Without a stored sort the table's default view keeps the query's row order.
            dv = dt.DefaultView
        End If

        Return dv
    End Function
    ''' <summary>
    ''' Search overload: same query and sequence filter, an unsorted view, then a RowFilter matching
    ''' the text inside the name or period, or its digits against the three hour columns.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
                VerifySequence(dt)
            ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strField, strJoin)
                VerifySequenceClientEmployee(dt)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The sort is cleared, so search results ignore any column sort kept in ViewState.
        dv = New DataView()
        dv.Table = dt
        dv.Sort = String.Empty

        ' Every non-digit is stripped before parsing: "40h" gives 40 and "7.5" gives 75, while
        ' text with no digits, or too many for an Integer, leaves find at 0.
        Dim testNumerical As String = strSearch
        Dim find As Integer
        Dim replace As New Regex("[^0-9]")
        testNumerical = replace.Replace(testNumerical, "")
        Integer.TryParse(testNumerical, find)
        ' Single quotes are doubled for the filter's string literal, and each [, ], * and % is
        ' wrapped in brackets so LIKE matches it as a plain character; O'Neil becomes O''Neil and
        ' 50% becomes 50[%].
        Dim strFilterSearch As String = System.Text.RegularExpressions.Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' A row stays if any clause matches; the numeric clauses compare with the parsed integer,
        ' so when find is 0, rows with zero billable, non-billable or total hours also match.
        dv.RowFilter = "EmployeeName LIKE '%" & strFilterSearch & "%' Or TimesheetPeriods LIKE '%" & strFilterSearch & "%' Or BillableHours in(" & find & ") or NonBillableHours in(" & find & ") or TotalHours in(" & find & ")"

        Return dv
    End Function

    ''' <summary>
    ''' Empty text rebinds the full list with the stored sort; any other text goes to the search
    ''' overload, which drops the sort.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim txtSearchText As String = txtSearch.Text.ToString

        ' Only length is tested, so a box holding only spaces still runs a search with spaces
        ' inside the LIKE patterns.
        If txtSearchText.Length > 0 Then
            Grd.DataSource = BindGrid(txtSearchText)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
    End Sub
    ''' <summary>
    ''' Sends each user kind to its own page; for any other session type no redirect happens and the
    ''' postback just re-renders.
    ''' </summary>
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            Response.Redirect("Dashboard.aspx")
        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            Response.Redirect("TimesheetApproval.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Renders a plain DataGrid of the export columns to HTML and sends that markup with a Word
    ''' content type and a .doc file name.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        ' This local shadows the page's Response property; both refer to the response of the
        ' current request.
        Dim Response As HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        ' An empty charset leaves the charset parameter off the Content-Type header.
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                ' A new DataGrid generates one column per query column, so the file headers are
                ' the SQL aliases and column names of strFieldWithoutId.
                Dim myDg As New System.Web.UI.WebControls.DataGrid
                Try
                    If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                        ' Exports use strFieldWithoutId and do not run the sequence check, so they
                        ' list every row the query returns, including rows the grid hides.
                        myDg.DataSource = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                        myDg.DataSource = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                myDg.DataBind()
                myDg.RenderControl(hw)
                Response.Write(sw.ToString())
                ' Ends the request here so the page's own markup is not appended after the
                ' exported table.
                Response.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Same HTML rendering as btnWord_Click, sent with an Excel content type and an .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim Response As HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'prepare the DataGrid
                Dim myDg As New System.Web.UI.WebControls.DataGrid
                Try
                    If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                        myDg.DataSource = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                        myDg.DataSource = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                myDg.DataBind()
                myDg.RenderControl(hw)
                Response.Write(sw.ToString())
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML table, then has iTextSharp's HTMLWorker parse that markup into an A4
    ''' PDF written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'prepare the DataGrid
                Dim myDg As New System.Web.UI.WebControls.DataGrid
                Try
                    If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                        myDg.DataSource = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                        myDg.DataSource = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                myDg.DataBind()
                myDg.RenderControl(hw)


                ' The rendered HTML is read back as text because HTMLWorker parses from a
                ' TextReader.
                Dim sr As New StringReader(sw.ToString())

                ' A4 page with 10-point margins on the left, right and top and none at the bottom.
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)

                ' The writer must be bound to the document before Open; Parse then adds elements
                ' to the open document, and Close writes the finished PDF to the output stream.
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Without Close the PDF trailer is never written and the downloaded file is
                ' incomplete.
                pdfDoc.Close()

                ' Stops the request so no page markup follows the PDF bytes.
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a comma separated file from the query result. Values are quoted, so a value holding a
    ''' comma or line break stays one field. Every line,
    ''' including the header, ends with a trailing comma.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        ' Uses the page's own Response; with Buffer on, the whole file is held until Flush below.
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' This local table shadows the dt field, so the CSV export leaves the grid's data
        ' untouched.
        Dim dt As New DataTable
        Dim oStrBuilder As New StringBuilder()

        Try
            If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
            ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                dt = objTimesheetDetailApprovals.GetTimesheetDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Builds Header
        For x = 0 To dt.Columns.Count - 1
            ' Header names are written unquoted, each followed by a comma.
            oStrBuilder.Append(dt.Columns(x).ColumnName & ",")
        Next
        ' vbCr and vbLf together end every line with CR LF.
        oStrBuilder.Append(vbCr & vbLf)

        ' Builds rows
        For y = 0 To dt.Rows.Count - 1
            For x = 0 To dt.Columns.Count - 1
                ' Each value is quoted and inner quotes doubled: 8 becomes "8", and He said "hi"
                ' becomes "He said ""hi""". A DBNull value becomes an empty quoted field through
                ' ToString.
                oStrBuilder.Append("""" & dt.Rows(y).Item(x).ToString().Replace("""", """""") & """,")
            Next
            oStrBuilder.Append(vbCr & vbLf)
        Next

        'Export the output by writing it to the Response Stream

        Response.Output.Write(oStrBuilder.ToString())
        ' Flush sends the buffered file before End stops the request.
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Queues an approval notice addressed to the timesheet owner, only when
    ''' IsEmailNotificationSend allows this template for the user's account. The two branches differ
    ''' only in which session object supplies the account and the time zone.
    ''' </summary>
    Private Sub SendEmailApproved(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String)
        Dim objEmailNotificationAccount As New TTS.EmailNotificationAccounts
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            ' The same template id is used both for the permission check and as the message
            ' template.
            If objEmailNotificationAccount.IsEmailNotificationSend("114d026d-1f9c-4d4c-bc21-6cd7e4cea73e", Session("ses_objEmployee").AccountId.ToString) Then
                Try

                    '' TIME SHEET PASSED SEQUENCE LEVEL
                    '' ================================

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    ' Parameters form an XML fragment with Name, From, To and ProjectName
                    ' elements, closed when ParameterString is assigned.
                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("114d026d-1f9c-4d4c-bc21-6cd7e4cea73e")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")

                    ' Send time is the server's current time converted into the signed-in user's
                    ' zone; FindSystemTimeZoneById throws for an unknown id, and the Catch then
                    ' redirects.
                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ' Escape replaces XML special characters, so a name such as A&B keeps the
                    ' fragment well formed.
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                    ' Dates are joined with VB's culture-based Date to String conversion and are
                    ' not escaped.
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    ' A failure redirects and ends the request, so the rest of btnUpdate_Click,
                    ' including grid rows not yet handled, does not run.
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            If objEmailNotificationAccount.IsEmailNotificationSend("114d026d-1f9c-4d4c-bc21-6cd7e4cea73e", Session("ses_objClientEmployee").AccountId.ToString) Then
                Try

                    '' TIME SHEET PASSED SEQUENCE LEVEL
                    '' ================================

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("114d026d-1f9c-4d4c-bc21-6cd7e4cea73e")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")

                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Queues the approver's own approval notice: Name carries the approver's full name from the
    ''' session and FullName the timesheet owner's, and the recipient is the approver id passed in.
    ''' Client employees get a different template and recipient type id from employees.
    ''' </summary>
    Private Sub SendEmailApprovedByApprover(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String)
        Dim objEmailNotificationAccount As New TTS.EmailNotificationAccounts
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            ' The notice is queued only when the account has this template enabled.
            If objEmailNotificationAccount.IsEmailNotificationSend("79ed6ca8-937e-4a30-88da-afcc0a565730", Session("ses_objEmployee").AccountId.ToString) Then
                Try

                    '' TIME SHEET PASSED SEQUENCE LEVEL
                    '' ================================

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("79ed6ca8-937e-4a30-88da-afcc0a565730")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")

                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ' CStr turns the late-bound FullName into a String before escaping it.
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</Name>"

                    ' FullName is the timesheet owner's name passed in by the caller, distinct
                    ' from the approver's Name above.
                    strParam = strParam & "<FullName>" & System.Security.SecurityElement.Escape(strFullName) & "</FullName>"
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            ' The client employee branch checks and sends with a template id of its own.
            If objEmailNotificationAccount.IsEmailNotificationSend("24827ecb-c0ac-4bb8-a08c-d9dad4571460", Session("ses_objClientEmployee").AccountId.ToString) Then
                Try

                    '' TIME SHEET PASSED SEQUENCE LEVEL
                    '' ================================

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("24827ecb-c0ac-4bb8-a08c-d9dad4571460")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("d9a37912-284f-4efb-bd12-51e8fedd7190")

                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objClientEmployee").FullName)) & "</Name>"

                    strParam = strParam & "<FullName>" & System.Security.SecurityElement.Escape(strFullName) & "</FullName>"
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejection notice to the timesheet owner with the same parameter layout as SendEmailApproved;
    ''' both user kinds check and send the same template id.
    ''' </summary>
    Private Sub SendEmailRejected(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String)
        Dim objEmailNotificationAccount As New TTS.EmailNotificationAccounts
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            If objEmailNotificationAccount.IsEmailNotificationSend("33bbcb8f-6c93-483c-8cff-066090fc428e", Session("ses_objEmployee").AccountId.ToString) Then
                Try

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("33bbcb8f-6c93-483c-8cff-066090fc428e")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")

                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            If objEmailNotificationAccount.IsEmailNotificationSend("33bbcb8f-6c93-483c-8cff-066090fc428e", Session("ses_objClientEmployee").AccountId.ToString) Then
                Try

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("33bbcb8f-6c93-483c-8cff-066090fc428e")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")

                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Approver's copy of a rejection, with Name and FullName filled as in
    ''' SendEmailApprovedByApprover.
    ''' </summary>
    Private Sub SendEmailRejectedByApprover(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String)
        Dim objEmailNotificationAccount As New TTS.EmailNotificationAccounts
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            If objEmailNotificationAccount.IsEmailNotificationSend("a63533af-e763-4a5b-8f99-dfdf28ae37ff", Session("ses_objEmployee").AccountId.ToString) Then
                Try

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("a63533af-e763-4a5b-8f99-dfdf28ae37ff")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")

                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</Name>"

                    strParam = strParam & "<FullName>" & System.Security.SecurityElement.Escape(strFullName) & "</FullName>"
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            If objEmailNotificationAccount.IsEmailNotificationSend("a63533af-e763-4a5b-8f99-dfdf28ae37ff", Session("ses_objClientEmployee").AccountId.ToString) Then
                Try

                    Dim OutMsg As New TTS.OutgoingMessage
                    Dim strParam As String = ""

                    strParam = "<Parameter>"
                    OutMsg.EmailTemplateId = New Guid("21fa5b77-a4f8-4d9a-9173-2c7aae45a942")
                    OutMsg.RecipientId = gudEmployeeId
                    OutMsg.RecipientTypeId = New Guid("d9a37912-284f-4efb-bd12-51e8fedd7190")

                    OutMsg.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                    strParam = strParam & "<Name>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objClientEmployee").FullName)) & "</Name>"

                    strParam = strParam & "<FullName>" & System.Security.SecurityElement.Escape(strFullName) & "</FullName>"
                    strParam = strParam & "<From>" & dtStartDate & "</From>"
                    strParam = strParam & "<To>" & dtEndDate & "</To>"
                    strParam = strParam & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"

                    OutMsg.ParameterString = strParam & "</Parameter>"

                    TTS.eLib.Process(OutMsg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves each decided row on the current grid page. The decision goes to the first sequence
    ''' level the user holds; if no matching approval remains for the detail, final statuses are
    ''' set, mails are queued, and task progress and rates are recalculated. A rejection then
    ''' spreads to all approvals of the detail, and the grid is rebound.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Dim i As Integer
        ' True once a sequence level had one of this user's approvals to update; reset for each
        ' row.
        Dim j As Boolean = False
        Dim IsCheckedApproved As Boolean
        Dim IsCheckedRejected As Boolean

        ' Only rows on the visible grid page are processed; other pages keep their undecided
        ' state.
        For i = 0 To Grd.Rows.Count - 1
            Dim objTimesheetDetailApproval As New TTS.TimesheetDetailApproval
            Dim strComments As String = ""
            Dim gudTimesheetDetailId As String = ""
            Dim gudTimesheetId As String = ""
            Dim strTimesheetDetailApprovalId As String

            ' The label holds the approval id bound from TimesheetDetailApprovalId, so the grid
            ' template must keep these control ids.
            strTimesheetDetailApprovalId = CType(Grd.Rows(i).FindControl("labTimesheetDetailApprovalId"), Label).Text
            IsCheckedApproved = CType(Grd.Rows(i).FindControl("rbApproved"), RadioButton).Checked
            IsCheckedRejected = CType(Grd.Rows(i).FindControl("rbRejected"), RadioButton).Checked

            ' The comment is read for every row but is saved only on rows where a decision was
            ' made.
            strComments = CType(Grd.Rows(i).FindControl("txtApprovalComment"), TextBox).Text

            ' Rows with neither button checked are skipped; if both read as checked, approval wins
            ' because every later branch tests IsCheckedApproved first.
            If IsCheckedApproved = True Or IsCheckedRejected = True Then

                Try

                    j = False
                    ' The row's approval is reloaded only for its detail and timesheet ids; the
                    ' decision itself is written to the approvals that match the user and sequence
                    ' level.
                    objTimesheetDetailApproval = objTimesheetDetailApprovals.GetById(strTimesheetDetailApprovalId)
                    gudTimesheetDetailId = objTimesheetDetailApproval.TimesheetDetailId.ToString
                    gudTimesheetId = objTimesheetDetailApproval.TimesheetId.ToString

                    '' SEQ => 1 FOR EMPLOYEE APPROVAL FIRST
                    ''==========================
                    j = SaveTimesheetDetailApprovalBySequence(objTimesheetDetailApproval, IsCheckedApproved, IsCheckedRejected, strComments, 1)

                    '' SEQ => 2 FOR MANAGER APPROVAL SECOND
                    ''==========================
                    If j = False Then
                        ' Each later level is tried only when the earlier ones found nothing: a
                        ' user holding levels 2 and 4 for a detail updates level 2 on this click
                        ' and leaves level 4 untouched.
                        j = SaveTimesheetDetailApprovalBySequence(objTimesheetDetailApproval, IsCheckedApproved, IsCheckedRejected, strComments, 2)
                    End If

                    '' SEQ => 3 FOR PRACTICE LEAD APPROVAL THIRD
                    ''==========================
                    If j = False Then
                        ' Levels are tried in fixed order 1 to 5, so at most one level is saved
                        ' per row per click.
                        j = SaveTimesheetDetailApprovalBySequence(objTimesheetDetailApproval, IsCheckedApproved, IsCheckedRejected, strComments, 3)
                    End If

                    '' SEQ => 4 FOR PROJECT MANAGER APPROVAL FOURTH
                    ''==========================
                    If j = False Then
                        j = SaveTimesheetDetailApprovalBySequence(objTimesheetDetailApproval, IsCheckedApproved, IsCheckedRejected, strComments, 4)
                    End If

                    '' SEQ => 5 FOR CLIENT APPROVAL FIFTH
                    ''==========================
                    If j = False Then
                        j = SaveTimesheetDetailApprovalBySequence(objTimesheetDetailApproval, IsCheckedApproved, IsCheckedRejected, strComments, 5)
                    End If

                    ' Nothing past here runs unless a level was saved, so lblupdate appears only
                    ' after a real save.
                    If j = True Then
                        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                            ' *****************DB CHECK (START) *********************
                            If objTimesheetDetailApprovals.GetTimesheetDetailApprovals(True, "", gudTimesheetDetailId, "", #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, gudTimesheetId, 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "").Count = 0 Then

                                ' Reached when the approval query above, using the grid's status
                                ' filter, counts none left for this detail, so this decision
                                ' settles the detail's own status.
                                Dim objTimesheetDetail As New TTS.TimesheetDetail

                                ' The detail is loaded fresh so its Timesheet, Employee and
                                ' Project navigation can supply mail data below.
                                objTimesheetDetail = objTimesheetDetails.GetById(gudTimesheetDetailId)

                                ' Approval stamps the detail with the approved status id;
                                ' rejection stamps it rejected and marks the whole timesheet
                                ' rejected at once.
                                If IsCheckedApproved = True Then
                                    objTimesheetDetail.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                    objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                ElseIf IsCheckedRejected = True Then
                                    objTimesheetDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                    objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                                    ' The parent timesheet is saved before the detail, so a
                                    ' failure between the two saves leaves the timesheet already
                                    ' rejected.
                                    Dim objTimesheet As New TTS.Timesheet
                                    objTimesheet = objTimesheets.GetById(gudTimesheetId)
                                    objTimesheet.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                    objTimesheet.ModifyById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
                                    objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                    objTimesheets.Save(objTimesheet, False, True)
                                End If
                                ' Audit fields take the approver's EmployeeId and the current time
                                ' in the approver's zone.
                                objTimesheetDetail.ModifyById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
                                objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                ' The detail is saved before mails and recalculation, so a later
                                ' exception redirects with this status already stored.
                                objTimesheetDetails.Save(objTimesheetDetail, False, True)

                                ' Mails, task progress and rates follow the decision; in this
                                ' employee branch rates are set for this detail alone.
                                If IsCheckedApproved = True Then
                                    ' ********************send email for approve (start)********************

                                    SendEmailApproved(objTimesheetDetail.Timesheet.EmployeeId, objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    ' The approver's copy is addressed to their own EmployeeId.
                                    SendEmailApprovedByApprover(If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId), objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    ' ********************send email for approve (end)**********************

                                    ' ********************update task persentage(start)*********************

                                    UpdateTaskPersentage(objTimesheetDetail)
                                    ' ********************update task persentage(end)***********************

                                    ' **************Calculate Rates (start)*******************
                                    SetRates(objTimesheetDetail.TimesheetDetailId)
                                    ' **************Calculate Rates (end)*********************
                                ElseIf IsCheckedRejected = True Then
                                    ' ********************send email for reject (start)********************
                                    SendEmailRejected(objTimesheetDetail.Timesheet.EmployeeId, objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    SendEmailRejectedByApprover(If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId), objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    ' ********************send email for reject (end)**********************
                                End If

                                ' Uses the grid's status filter plus the id this page writes on
                                ' rejection; a count of zero makes the code settle the timesheet
                                ' itself and every detail in it.
                                If objTimesheetDetails.GetTimesheetDetails(True, "", gudTimesheetId, "", "", "", "", "", 0D, 0D, 0D, 0D, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "00000000-0000-0000-0000-000000000000", "8acad98c-b189-40fc-9448-625495d14b75").Count = 0 Then

                                    Dim arrDetails As New ArrayList
                                    Dim objTimesheet As New TTS.Timesheet

                                    objTimesheet = objTimesheets.GetById(gudTimesheetId)
                                    ' On rejection the timesheet keeps the status set earlier and
                                    ' only its audit fields change here.
                                    If IsCheckedApproved = True Then
                                        objTimesheet.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                    End If
                                    objTimesheet.ModifyById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
                                    objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                    objTimesheets.Save(objTimesheet, False, True)

                                    ' Loads every detail of the timesheet for the account and
                                    ' overwrites each status with this decision, so all details of
                                    ' a settled timesheet end with the same status.
                                    arrDetails = objTimesheetDetails.GetTimesheetDetails(True, "", gudTimesheetId, "", "00000000-0000-0000-0000-000000000000", "", "", "", 0D, 0D, 0D, 0D, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "")
                                    For Each objDetail As TTS.TimesheetDetail In arrDetails
                                        If IsCheckedApproved = True Then
                                            objDetail.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                            objDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                        ElseIf IsCheckedRejected = True Then
                                            objDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                            objDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                        End If

                                        objDetail.ModifyById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
                                        objDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                        objDetail = objTimesheetDetails.Save(objDetail, True, True)
                                    Next
                                End If
                            End If
                            ' *****************DB CHECK (END) *********************
                            If IsCheckedRejected = True Then

                                ' *****************RejectionTree (start)*******************
                                RejectionTree(New Guid(gudTimesheetDetailId))
                                ' *****************RejectionTree (end)*********************
                            End If
                        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                            ' *****************DB CHECK (START) *********************
                            If objTimesheetDetailApprovals.GetTimesheetDetailApprovals(True, "", gudTimesheetDetailId, "", #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, gudTimesheetId, 0, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "").Count = 0 Then

                                ' Same steps as the employee branch with client employee ids and
                                ' zone, except that rates are set per detail inside the
                                ' timesheet-wide loop below.
                                Dim objTimesheetDetail As New TTS.TimesheetDetail

                                objTimesheetDetail = objTimesheetDetails.GetById(gudTimesheetDetailId)

                                If IsCheckedApproved = True Then
                                    objTimesheetDetail.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                    objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                ElseIf IsCheckedRejected = True Then
                                    objTimesheetDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                    objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))

                                    Dim objTimesheet As New TTS.Timesheet
                                    objTimesheet = objTimesheets.GetById(gudTimesheetId)
                                    objTimesheet.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                    objTimesheet.ModifyById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
                                    objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                    objTimesheets.Save(objTimesheet, False, True)
                                End If
                                ' Audit fields record the ClientEmployeeId as the modifier.
                                objTimesheetDetail.ModifyById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
                                objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                objTimesheetDetails.Save(objTimesheetDetail, False, True)

                                If IsCheckedApproved = True Then
                                    ' ********************send email for approve (start)********************

                                    SendEmailApproved(objTimesheetDetail.Timesheet.EmployeeId, objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    SendEmailApprovedByApprover(If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId), objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    ' ********************send email for approve (end)**********************

                                    ' ********************update task persentage(start)*********************
                                    UpdateTaskPersentage(objTimesheetDetail)
                                    ' ********************update task persentage(end)***********************

                                ElseIf IsCheckedRejected = True Then
                                    ' ********************send email for reject (start)********************
                                    SendEmailRejected(objTimesheetDetail.Timesheet.EmployeeId, objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    SendEmailRejectedByApprover(If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId), objTimesheetDetail.Timesheet.Employee.FullName, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName)
                                    ' ********************send email for reject (end)**********************
                                End If

                                ' Same settling check as the employee branch, run with the client
                                ' employee's account.
                                If objTimesheetDetails.GetTimesheetDetails(True, "", gudTimesheetId, "", "", "", "", "", 0D, 0D, 0D, 0D, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objClientEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "00000000-0000-0000-0000-000000000000", "8acad98c-b189-40fc-9448-625495d14b75").Count = 0 Then

                                    Dim arrDetails As New ArrayList
                                    Dim objTimesheet As New TTS.Timesheet

                                    objTimesheet = objTimesheets.GetById(gudTimesheetId)
                                    If IsCheckedApproved = True Then
                                        objTimesheet.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                    End If
                                    objTimesheet.ModifyById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
                                    objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                    objTimesheets.Save(objTimesheet, False, True)

                                    arrDetails = objTimesheetDetails.GetTimesheetDetails(True, "", gudTimesheetId, "", "00000000-0000-0000-0000-000000000000", "", "", "", 0D, 0D, 0D, 0D, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objClientEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "")
                                    For Each objDetail As TTS.TimesheetDetail In arrDetails
                                        If IsCheckedApproved = True Then
                                            objDetail.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                            objDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                        ElseIf IsCheckedRejected = True Then
                                            objDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                            objDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                        End If

                                        objDetail.ModifyById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
                                        objDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                        objDetail = objTimesheetDetails.Save(objDetail, True, True)

                                        If IsCheckedApproved = True Then
                                            ' Rates are recalculated only on approval and only for
                                            ' a timesheet settled by this click, for each of its
                                            ' details.
                                            SetRates(objDetail.TimesheetDetailId)
                                        End If
                                    Next
                                End If
                            End If
                            ' *****************DB CHECK (END) *********************
                            If IsCheckedRejected = True Then

                                ' *****************RejectionTreeForClientEmp (start)*******************
                                RejectionTreeForClientEmp(New Guid(gudTimesheetDetailId))
                                ' *****************RejectionTreeForClientEmp (end)*********************
                            End If
                        End If

                        ' Any row that saved is enough for the message to appear.
                        lblupdate.Visible = True
                    End If
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        Next
        ' Rebinding re-runs the query, so rows that no longer match its status filter drop out of
        ' the grid.
        DataGrid()
    End Sub

    ''' <summary>
    ''' Recomputes rate and cost for each time entry of one detail: picks the rate history source
    ''' from the project's billing rate type, takes the first history row for the entry date, then
    ''' stores cost as the rate alone or rate times hours.
    ''' </summary>
    Private Sub SetRates(ByVal gudTimesheetDetailId As Guid)
        Dim objTimesheetDetailTimes As New TTS.TimesheetDetailTimes
        Dim arrTDT As New ArrayList
        ' Only the account id differs between the two user kinds.
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            ' *******************For Employee Rates (start)****************
            arrTDT = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", gudTimesheetDetailId.ToString, 0D, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0D, 0D)
            ' *******************For Employee Rates (end)*****************

        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            ' *******************For Employee Rates (start)****************
            arrTDT = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", gudTimesheetDetailId.ToString, 0D, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objClientEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0D, 0D)
            ' *******************For Employee Rates (end)*****************
        End If
        Dim arr As ArrayList
        For Each tdt As TTS.TimesheetDetailTime In arrTDT
            ' Both rates start at 0, so an unmatched rate type or empty history saves zero rates
            ' and zero costs.
            Dim dblEmployeeCost As Decimal = 0
            Dim dblBillingCost As Decimal = 0
            arr = New ArrayList
            ' The project's BillingRateTypeId selects which rate history is queried; each history
            ' is looked up by the entry's TimesheetDate.
            Select Case tdt.TimesheetDetail.Project.BillingRateTypeId.ToString
                Case "1bd4d872-a712-4508-8c93-ed7ebc71c2b2" '' Employee
                    Dim oEmployeeTimeSheetRateHistorys As New TTS.EmployeeBillingRateHistorys
                    arr = oEmployeeTimeSheetRateHistorys.GetEmployeeBillingRateHistorys(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", tdt.TimesheetDetail.Timesheet.EmployeeId.ToString, tdt.TimesheetDate.ToShortDateString)
                    If arr.Count > 0 Then
                        ' Only the first returned row is used; which row comes first depends on
                        ' the history query's ordering.
                        Dim objETSR As TTS.EmployeeBillingRateHistory = arr(0)
                        dblBillingCost = objETSR.BillingRate
                        dblEmployeeCost = objETSR.EmployeeRate
                    End If
                Case "277647d0-0823-4b9b-a0c7-670fb9d9b1fd" '' Project Employee
                    Dim oProjectEmployeeBillingRateHistorys As New TTS.ProjectEmployeeBillingRateHistorys
                    ' The work type id is sent as empty text when it is the all-zero Guid, and the
                    ' date as a culture-formatted short date string.
                    arr = oProjectEmployeeBillingRateHistorys.GetProjectEmployeeBillingRateHistorys(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", tdt.TimesheetDetail.ProjectId.ToString, tdt.TimesheetDetail.Timesheet.EmployeeId.ToString, IIf(tdt.TimesheetDetail.WorkTypeId.ToString = "00000000-0000-0000-0000-000000000000", "", tdt.TimesheetDetail.WorkTypeId.ToString), tdt.TimesheetDate.ToShortDateString)
                    If arr.Count > 0 Then
                        Dim objPETSR As TTS.ProjectEmployeeBillingRateHistory = arr(0)
                        dblBillingCost = objPETSR.BillingRate
                        dblEmployeeCost = objPETSR.EmployeeRate
                    End If
                Case "7c9c8914-9704-4bdc-80e7-f3d1aa160adf" '' Task
                    Dim oTaskTimeSheetRateHistorys As New TTS.TaskBillingRateHistorys
                    arr = oTaskTimeSheetRateHistorys.GetTaskBillingRateHistorys(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", tdt.TimesheetDetail.TaskId.ToString, tdt.TimesheetDate.ToShortDateString)
                    If arr.Count > 0 Then
                        Dim objTTSR As TTS.TaskBillingRateHistory = arr(0)
                        dblBillingCost = objTTSR.BillingRate
                        dblEmployeeCost = objTTSR.EmployeeRate
                    End If
                Case "bbf896c5-ba2d-433b-9954-d3a6bae7eab1" '' ProjectRole
                    Dim oPrTimeSheetRateHistorys As New TTS.ProjectRoleBillingRateHistorys
                    ' This history lookup takes the ids and a Date value directly, with the work
                    ' type id passed unchanged.
                    arr = oPrTimeSheetRateHistorys.GetProjectRoleBillingRateHistorys(tdt.TimesheetDetail.ProjectId.ToString, tdt.TimesheetDetail.WorkTypeId.ToString, tdt.TimesheetDetail.Timesheet.EmployeeId.ToString, tdt.TimesheetDate)
                    If arr.Count > 0 Then
                        Dim objPrTSR As TTS.ProjectRoleBillingRateHistory = arr(0)
                        dblBillingCost = objPrTSR.BillingRate
                        dblEmployeeCost = objPrTSR.EmployeeRate
                    End If
            End Select

            tdt.EmployeeRate = dblEmployeeCost
            tdt.BillingRate = dblBillingCost
            ' For projects with this billing type id cost equals the rate whatever the hours;
            ' otherwise cost is rate times TimeHours, so rate 60 with 7.5 hours gives 450.
            If tdt.TimesheetDetail.Project.ProjectBillingTypeId.ToString = "bd7fa027-e6f3-48bf-ae99-36213d5d2759" Then
                tdt.EmployeeCost = tdt.EmployeeRate
                tdt.BillingCost = tdt.BillingRate
            Else
                tdt.EmployeeCost = tdt.EmployeeRate * tdt.TimeHours
                tdt.BillingCost = tdt.BillingRate * tdt.TimeHours
            End If
            ' Each entry is saved on its own; there is no Catch here, so an exception goes to
            ' btnUpdate_Click's handler with earlier entries already saved.
            objTimesheetDetailTimes.Save(tdt, False, True)
        Next
    End Sub

    ''' <summary>
    ''' Adds the completed percentages of the detail's time entries to the task's stored percentage,
    ''' capped at 100: entries of 20 and 15 on a task at 70 give 105, saved as 100.
    ''' </summary>
    Private Sub UpdateTaskPersentage(ByVal objTimesheetDetail As TTS.TimesheetDetail)

        Try
            Dim objTimesheetDetailTimes As New TTS.TimesheetDetailTimes
            Dim arr As New ArrayList
            If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
                arr = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0D, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0D, 0D)
            ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
                arr = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0D, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objClientEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0D, 0D)
            End If

            Dim CompletedPersentage As Integer = 0
            For Each tdt As TTS.TimesheetDetailTime In arr
                CompletedPersentage = CompletedPersentage + tdt.PersentageCompleted
            Next

            Dim objTask As New TTS.Task
            Dim objTasks As New TTS.Tasks
            ' The task comes from the detail's TaskId; each call adds to the stored value rather
            ' than replacing it.
            objTask = objTasks.GetById(objTimesheetDetail.TaskId.ToString)
            ' IIf evaluates both branches, which only repeats the same sum here.
            objTask.CompletedPersentage = IIf(CompletedPersentage + objTask.CompletedPersentage > 100, 100, CompletedPersentage + objTask.CompletedPersentage)

            objTasks.Save(objTask, False, True)
        Catch ex As Exception
            ' Its own Catch redirects, so a task failure ends the request after the detail has
            ' been saved.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Marks every approval of the rejected detail as rejected, then the detail and its parent
    ''' timesheet; it reads only ses_objEmployee, so it serves the employee branch.
    ''' </summary>
    Private Sub RejectionTree(ByVal TimesheetDetailId As Guid)
        Dim objDetailApprovals As New TTS.TimesheetDetailApprovals
        Dim arrDetailApprovals As ArrayList
        Dim objRejectedDetail As New TTS.TimesheetDetail
        Dim objDetails As New TTS.TimesheetDetails
        Dim objSheets As New TTS.Timesheets

        ' Filters by detail and account only, with no approver, sequence or status filter, so
        ' approvals at every level are overwritten, including approved ones.
        arrDetailApprovals = objDetailApprovals.GetTimesheetDetailApprovals(True, "", TimesheetDetailId.ToString, "", #1/1/1900#, "", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "")

        ' Loaded once; its Timesheet property supplies the parent that is saved at the end.
        objRejectedDetail = objDetails.GetById(TimesheetDetailId.ToString)

        ' Each approval records the rejecting user and the time in the user's zone.
        For Each objDetailApproval As TTS.TimesheetDetailApproval In arrDetailApprovals

            objDetailApproval.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")

            objDetailApproval.RejectionOn = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objDetailApproval.RejectedById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)

            objDetailApproval.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objDetailApprovals.Save(objDetailApproval, False, True)
        Next

        ' The detail is saved rejected again even when btnUpdate_Click already did so; the repeat
        ' refreshes its status date and audit fields.
        objRejectedDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
        objRejectedDetail.ModifyById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
        objRejectedDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objRejectedDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objDetails.Save(objRejectedDetail, False, True)

        ' Saves the timesheet reached through the detail's Timesheet property rather than one
        ' reloaded by id.
        objRejectedDetail.Timesheet.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
        objRejectedDetail.Timesheet.ModifyById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
        objRejectedDetail.Timesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objRejectedDetail.Timesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        objSheets.Save(objRejectedDetail.Timesheet, False, True)
    End Sub
    ''' <summary>
    ''' Client employee version of RejectionTree: the same steps using the client employee's
    ''' account, id and time zone.
    ''' </summary>
    Private Sub RejectionTreeForClientEmp(ByVal TimesheetDetailId As Guid)
        Dim objDetailApprovals As New TTS.TimesheetDetailApprovals
        Dim arrDetailApprovals As ArrayList
        Dim objRejectedDetail As New TTS.TimesheetDetail
        Dim objDetails As New TTS.TimesheetDetails
        Dim objSheets As New TTS.Timesheets

        ' Same unfiltered query as in RejectionTree, so every approval of the detail at every
        ' level is marked rejected.
        arrDetailApprovals = objDetailApprovals.GetTimesheetDetailApprovals(True, "", TimesheetDetailId.ToString, "", #1/1/1900#, "", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "")

        objRejectedDetail = objDetails.GetById(TimesheetDetailId.ToString)

        For Each objDetailApproval As TTS.TimesheetDetailApproval In arrDetailApprovals

            objDetailApproval.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")

            objDetailApproval.RejectionOn = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
            objDetailApproval.RejectedById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)

            objDetailApproval.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
            objDetailApprovals.Save(objDetailApproval, False, True)
        Next

        objRejectedDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
        objRejectedDetail.ModifyById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
        objRejectedDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
        objRejectedDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
        objDetails.Save(objRejectedDetail, False, True)

        objRejectedDetail.Timesheet.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
        objRejectedDetail.Timesheet.ModifyById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
        objRejectedDetail.Timesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
        objRejectedDetail.Timesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
        objSheets.Save(objRejectedDetail.Timesheet, False, True)
    End Sub

    ''' <summary>
    ''' Updates each approval of this detail assigned to the current user at one sequence level and
    ''' returns True if at least one was updated. The approval argument supplies only its
    ''' TimesheetDetailId.
    ''' </summary>
    Private Function SaveTimesheetDetailApprovalBySequence(ByVal objTimesheetDetailApproval As TTS.TimesheetDetailApproval, ByVal IsCheckedApproved As Boolean, ByVal IsCheckedRejected As Boolean, ByVal strComments As String, ByVal intSequence As Integer) As Boolean
        Dim arr As New ArrayList
        Dim blnReturn As Boolean = False

        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.Employee Then
            ' Filters by detail, the user's id as approver, account, sequence level and the same
            ' fixed status ids as the grid query, so it matches the same kind of rows the grid
            ' lists.
            arr = objTimesheetDetailApprovals.GetTimesheetDetailApprovals(True, "", objTimesheetDetailApproval.TimesheetDetailId.ToString, Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objEmployee").AccountId.ToString, "", intSequence, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "")

            ' An empty result leaves blnReturn False, which tells the caller to try the next
            ' level.
            For Each objDetailApproval As TTS.TimesheetDetailApproval In arr
                If IsCheckedApproved = True Then
                    objDetailApproval.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")

                    objDetailApproval.ApprovedOn = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objDetailApproval.ApprovedById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
                ElseIf IsCheckedRejected = True Then
                    objDetailApproval.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")

                    objDetailApproval.RejectionOn = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objDetailApproval.RejectedById = If(Session("ses_objEmployee").EmployeeId Is Nothing, Nothing, Session("ses_objEmployee").EmployeeId)
                End If
                ' The row's comment is written on approval and rejection alike, replacing any
                ' earlier comment.
                objDetailApproval.Comments = strComments
                objTimesheetDetailApprovals.Save(objDetailApproval, False, True)

                ' Set inside the loop, so True means at least one approval was saved at this
                ' level.
                blnReturn = True
            Next
        ElseIf Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            arr = objTimesheetDetailApprovals.GetTimesheetDetailApprovals(True, "", objTimesheetDetailApproval.TimesheetDetailId.ToString, Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "ac0122d5-3eb2-4d37-adc4-ec6210805968", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", intSequence, "", #1/1/1900#, "", "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "")

            For Each objDetailApproval As TTS.TimesheetDetailApproval In arr
                If IsCheckedApproved = True Then
                    objDetailApproval.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")

                    objDetailApproval.ApprovedOn = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                    objDetailApproval.ApprovedById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
                ElseIf IsCheckedRejected = True Then
                    objDetailApproval.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")

                    objDetailApproval.RejectionOn = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                    objDetailApproval.RejectedById = If(Session("ses_objClientEmployee").ClientEmployeeId Is Nothing, Nothing, Session("ses_objClientEmployee").ClientEmployeeId)
                End If
                objDetailApproval.Comments = strComments
                objTimesheetDetailApprovals.Save(objDetailApproval, False, True)

                blnReturn = True
            Next
        End If
        ' False when the session type is neither user kind or no approval matched this level.
        Return blnReturn
    End Function
End Class
