' Lists the expense claims waiting on the signed-in approver and lets that approver page, sort,
' search and export them, and approve or reject them. The kind of approver is read from
' Session("ses_object_type"), and the ids come from either Session("ses_objEmployee") or
' Session("ses_objClientEmployee"). Each grid load (DataGrid and both BindGrid overloads) queries
' with strField and strJoin, filters the result through VerifySequence or
' VerifySequenceClientEmployee, and keeps it in the dt field for the current request; the sort
' column and direction survive postbacks in ViewState. On update, CheckVal must pass first; each
' chosen row is then saved at the first sequence level from 1 to 5 that has rows for this user.
' When a follow-up lookup finds no remaining approval rows, the claim header and its detail lines
' get the chosen status and notification mails go out.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web.UI.DataVisualization.Charting
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Web
Imports System.Web.UI.HtmlTextWriter
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Imports iTextSharp
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports MigraDocCore
Imports MigraDocCore.DocumentObjectModel
Imports MigraDocCore.DocumentObjectModel.Styles
Imports MigraDocCore.DocumentObjectModel.Tables

Public Class ExpenseApproval
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Starts as an empty instance and is replaced in Page_Load by what GeneralPreferencess.GetById
    ''' returns for the user's account; for a session type that is neither user kind it stays the
    ''' empty instance.
    ''' </summary>
    Private GeneralPreferences As New TTS.GeneralPreferences
    Private GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Data-access object shared by all handlers in a request; it serves the list queries as well
    ''' as the per-row loads and saves in btnUpdate_Click and
    ''' SaveAccountExpenseDetailApprovalBySequence.
    ''' </summary>
    Private objAccountExpenseDetailApprovals As New TTS.AccountExpenseDetailApprovals
    Private objAccountExpenseDetails As New TTS.AccountExpenseDetails
    Private objAccountExpenses As New TTS.AccountExpenses
    ''' <summary>
    ''' Holds the table of the last grid load in this request; DataGrid and both BindGrid overloads
    ''' overwrite it, and the sequence filter removes rows from it in place. A new page instance is
    ''' built per request, so nothing in it carries over between postbacks.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Select list for the grid query. Every column is wrapped in max or sum, so each returned row
    ''' merges several approval rows. EmployeeName joins first name, middle initial and last name
    ''' with spaces. ExpenseDate is the first 12 characters of SQL Server style 107, which spells
    ''' the month by name. Amount is the currency symbol, a space and the summed detail amounts
    ''' passed through dbo.F_AddThousandSeparators. Because ExpenseDate and Amount come back as
    ''' text, sorting and LIKE searches on them compare those strings.
    ''' </summary>
    Private strField() As String = {"max(tblAccountExpenseDetailApproval.AccountExpenseDetailApprovalId) as AccountExpenseDetailApprovalId", " max(tblAccountExpenseDetailApproval.SequenceOrder) as SequenceOrder", " max(tblAccountExpenseDetailApproval.AccountExpenseId) as AccountExpenseId", "(Max(tblEmployee.FirstName) + ' ' + max(tblEmployee.MiddleInitial)+ ' ' + max(tblEmployee.LastName)) as EmployeeName", "max(tblAccountExpense.Description) as Description", "LEFT(CONVERT(VARCHAR,(max(tblAccountExpense.ExpenseDate)), 107), 12) as ExpenseDate", "(max(tblCurrency.Symbol) + ' ' + dbo.F_AddThousandSeparators(sum(tblAccountExpenseDetail.Amount))) as  Amount"}
    ''' <summary>
    ''' The four display columns of strField without the id and SequenceOrder columns; the exports
    ''' use it. VerifySequence reads AccountExpenseId and SequenceOrder, so a table built from this
    ''' list cannot be passed to it, and the exports do not apply that filter.
    ''' </summary>
    Private strFieldWithoutId() As String = {"(Max(tblEmployee.FirstName) + ' ' + max(tblEmployee.MiddleInitial)+ ' ' + max(tblEmployee.LastName)) as EmployeeName", "max(tblAccountExpense.Description) as Description", "LEFT(CONVERT(VARCHAR,(max(tblAccountExpense.ExpenseDate)), 107), 12) as ExpenseDate", "(max(tblCurrency.Symbol) + ' ' + dbo.F_AddThousandSeparators(sum(tblAccountExpenseDetail.Amount))) as  Amount"}
    ''' <summary>
    ''' Joins the approval rows out to the expense header, its detail line, the claimant and the
    ''' currency. The employee join is INNER, so an approval whose expense has no matching employee
    ''' row, including one whose expense is absent after the first LEFT join, drops out of the
    ''' result.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblAccountExpense on tblAccountExpenseDetailApproval.AccountExpenseId = tblAccountExpense.AccountExpenseId", " LEFT OUTER JOIN tblAccountExpenseDetail on tblAccountExpenseDetailApproval.AccountExpenseDetailId = tblAccountExpenseDetail.AccountExpenseDetailId", " Inner JOIN tblEmployee on tblAccountExpense.EmployeeId = tblEmployee.EmployeeId", "LEFT OUTER JOIN tblCurrency on tblAccountExpenseDetail.CurrencyId = tblCurrency.CurrencyId"}


    ''' <summary>
    ''' Runs on every request, postbacks included. It guards the session, sets up the shared user
    ''' controls and loads the account preferences; only on the first load does it set up
    ''' navigation, the menu and the grid. Preferences are loaded before the IsPostBack block
    ''' because PageSize is read from them there.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session object type no ids can be read from session, so the user is sent to
        ' the login page before anything else runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Called on every request, not just the first, so the header texts and the privilege setup
        ' are applied again after each postback.
        Call LoadTag()

        ' Registered through ScriptManager so the client call to setupResponsiveTables() is
        ' emitted on full and asynchronous postbacks alike.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' The session value is compared with the byte value of the enum; an employee's and a
        ' client employee's preferences come from the AccountId of different session objects.
        If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
            GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
            GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objClientEmployee").AccountId.ToString)
        End If

        If Not IsPostBack Then

            ' Set only on the first load; the grid keeps its PageSize in view state across
            ' postbacks, so a changed preference shows after the page is opened afresh.
            Grd.PageSize = GeneralPreferences.PageSize.Size

            ' The navigation and menu user controls are found by id and cast; a missing control
            ' would leave a Nothing reference, and a control of another type would fail the cast.
            Dim subLinkCustom As NavigationTag
            Dim subLink As UserControl
            subLink = Page.FindControl("tagNavigation")
            subLinkCustom = subLink
            subLinkCustom.AddLink("Expense Approval", "ExpenseApproval.aspx")
            Dim TagMenuItm As MenuTag
            Dim Resultm As UserControl
            Resultm = Page.FindControl("tagMenu")
            TagMenuItm = DirectCast(Resultm, MenuTag)
            TagMenuItm.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b" 'Id of menu on flatfile
            TagMenuItm.strMenuItem = "Manage Approval"
            TagMenuItm.strMenuSub = "Expense Approval"

            ' First grid fill; later fills come from paging, sorting, search, update and refresh.
            Call DataGrid()
        End If

        ' Hidden at the start of every request, so the update message appears only on the postback
        ' where btnUpdate_Click, which runs after Load, makes it visible again.
        lblupdate.Visible = False

    End Sub


    ''' <summary>
    ''' Finds the start, header and form user controls by their ids and sets them up. StartTags is
    ''' cast with DirectCast, while the other two are assigned from UserControl by implicit
    ''' conversion.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags1 As StartTags
        Dim Result1 As UserControl
        Result1 = Page.FindControl("tagStartTags")
        tagStartTags1 = DirectCast(Result1, StartTags)
        tagStartTags1.SetFilePrivileges()

        Dim tagH As HeaderTag
        Dim resultH As UserControl
        resultH = Page.FindControl("tagHeader")
        tagH = resultH
        tagH.strHeader = "Expense Approval"

        Dim tagF As FormTagC
        Dim resultF As UserControl
        resultF = Page.FindControl("tagFormC")
        tagF = resultF
        tagF.strHeader = "Expense Approval"
    End Sub

    ''' <summary>
    ''' Reloads the grid from the database with the current user's ids, filters it by sequence,
    ''' binds it and toggles the empty-list message. It ignores the ViewState sort and the search
    ''' box, so after btnUpdate_Click or btnRefresh_Click the grid shows in query order.
    ''' </summary>
    Private Sub DataGrid()

        Try

            If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
                ' The employee branch passes the employee id and account id with strField and
                ' strJoin; the client-employee branch below passes ClientEmployeeId in the same
                ' position. Each query is followed by its matching sequence filter, so the grid
                ' gets the filtered table.
                dt = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strField, strJoin, False, True)
                Call VerifySequence(dt)


            ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
                dt = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strField, strJoin, False, True)
                Call VerifySequenceClientEmployee(dt)
            End If


        Catch Ex As Exception
            ' The exception is stored in Session("ses_objException") for ErrorPage.aspx before the
            ' browser is redirected there.
            Session("ses_objException") = Ex
            Response.Redirect("ErrorPage.aspx")

        End Try

        ' Binds whatever dt holds; with neither user type matched, dt is still the empty table the
        ' field was created with, and the no-record message shows.
        Grd.DataSource = dt
        Grd.DataBind()

        ' Zero rows after filtering show the message under a line break; one or more rows hide it.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>" + "(" + "No Expense Sheet found" + ")"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Calls IsAccountExpenseSequnceRight for each row with the employee's AccountId, the row's
    ''' AccountExpenseId and its SequenceOrder, and removes every row for which the call returns
    ''' True. Indexes are gathered first and removed afterwards. Removing inside the first loop
    ''' would shift later rows down while the loop's upper bound, fixed at the start, runs past the
    ''' new end. The table is changed in place.
    ''' </summary>
    Private Sub VerifySequence(ByRef dtVerifySequence As DataTable)

        Dim alIndexes As New ArrayList
        Dim i As Integer
        For i = 0 To dtVerifySequence.Rows.Count - 1
            ' The account comes from the session employee and not from the row, so every row is
            ' checked against the approver's own account.
            If objAccountExpenseDetailApprovals.IsAccountExpenseSequnceRight(Session("ses_objEmployee").AccountId.ToString, dtVerifySequence.Rows.Item(i).Item("AccountExpenseId").ToString, dtVerifySequence.Rows.Item(i).Item("SequenceOrder")) = True Then
                alIndexes.Add(i)
            End If
        Next

        Dim IndexRowsRemove As Integer
        ' Removal runs from the highest collected index down. With rows 0 to 4 and indexes 1 and 3
        ' collected, row 3 goes first and row 1 second. Removing row 1 first would move the old
        ' row 3 to index 2, and the second RemoveAt would hit the wrong row.
        For IndexRowsRemove = alIndexes.Count - 1 To 0 Step -1
            dtVerifySequence.Rows.RemoveAt(alIndexes.Item(IndexRowsRemove))
        Next

    End Sub

    ''' <summary>
    ''' Same filter as VerifySequence, except that the AccountId passed to
    ''' IsAccountExpenseSequnceRight comes from Session("ses_objClientEmployee"); the two are line
    ''' for line alike apart from that.
    ''' </summary>
    Private Sub VerifySequenceClientEmployee(ByRef dtVerifySequence As DataTable)
        Dim alIndexes As New ArrayList
        Dim i As Integer
        For i = 0 To dtVerifySequence.Rows.Count - 1
            If objAccountExpenseDetailApprovals.IsAccountExpenseSequnceRight(Session("ses_objClientEmployee").AccountId.ToString, dtVerifySequence.Rows.Item(i).Item("AccountExpenseId").ToString, dtVerifySequence.Rows.Item(i).Item("SequenceOrder")) = True Then
                alIndexes.Add(i)
            End If
        Next

        Dim IndexRowsRemove As Integer
        For IndexRowsRemove = alIndexes.Count - 1 To 0 Step -1
            dtVerifySequence.Rows.RemoveAt(alIndexes.Item(IndexRowsRemove))
        Next

    End Sub

    ''' <summary>
    ''' Moves to the page the pager asks for and rebinds through BindGrid() without a search term.
    ''' Any search filter in force is dropped, and the box is cleared to match, while the stored
    ''' sort stays applied.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging

        Grd.PageIndex = e.NewPageIndex
        ' BindGrid() reapplies the stored sort, so the new page continues in the same order.
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Toggles the direction when the same column is clicked again and starts a new column at
    ''' ascending, then stores the column and rebinds. Example: a first click on Description stores
    ''' "Description" and " ASC", a second click flips it to " DESC", and a click on Amount resets
    ''' to " ASC". The leading space in each direction value lets BindGrid join column and direction
    ''' without a separator.
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting

        If ViewState("sortExpr") = e.SortExpression Then

            ' The direction is only read when a column was stored before, and storing a column
            ' here also stores a direction, so a stored column without a direction does not arise
            ' from this handler.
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

        ' The search box is cleared because BindGrid() applies no text filter.
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Reloads and filters the data as DataGrid does, then returns a view sorted by the stored
    ''' column and direction, such as "Description DESC", or the table's default view when no sort
    ''' has been chosen yet.
    ''' </summary>
    Private Function BindGrid() As DataView

        Dim dv As New DataView
        Try

            If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
                dt = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strField, strJoin, False, True)
                Call VerifySequence(dt)
            ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
                dt = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strField, strJoin, False, True)
                Call VerifySequenceClientEmployee(dt)
            End If


        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

        If Not ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            ' The stored expression comes from the grid column's SortExpression, so it must name a
            ' column of dt; DataView throws for an unknown column name.
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")

            Return dv
        Else

            Return dt.DefaultView
        End If

    End Function

    ''' <summary>
    ''' Search overload: reloads and filters as BindGrid() does, then returns an unsorted view
    ''' holding the rows whose ExpenseDate, Description or Amount text contains the search term
    ''' anywhere.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView

        Dim dv As New DataView
        Try


            If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
                dt = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strField, strJoin, False, True)
                Call VerifySequence(dt)


            ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
                dt = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strField, strJoin, False, True)
                Call VerifySequenceClientEmployee(dt)

            End If


        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

        dv = New DataView
        dv.Table = dt
        ' An empty Sort clears ordering, so a search result ignores the column chosen in
        ' Grd_Sorting until the grid is rebound through BindGrid().
        dv.Sort = String.Empty

        Dim InputStr As String = strSearch
        Dim MyNumber As Integer
        Dim MyRegEx As System.Text.RegularExpressions.Regex
        Dim PlainNumber As String
        MyRegEx = New RegularExpressions.Regex("[^0-9]")
        PlainNumber = MyRegEx.Replace(InputStr, "")
        Integer.TryParse(PlainNumber, MyNumber)

        ' Example: the term it's 5% becomes it''s 5[%] before it goes into the three LIKE
        ' patterns.
        Dim strFilterValue As String = strSearch.Replace("'", "''")
        strFilterValue = RegularExpressions.Regex.Replace(strFilterValue, "[\[\]\*%]", "[$0]")
        ' Single quotes are doubled as DataView expressions require. The characters '*', '%', '['
        ' and ']' are wrapped in brackets so they match as plain text.
        ' EmployeeName is not searched.
        dv.RowFilter = "ExpenseDate LIKE '%" & strFilterValue & "%' Or Description LIKE '%" & strFilterValue & "%' Or Amount LIKE '%" & strFilterValue & "%'"

        Return dv
    End Function

    ''' <summary>
    ''' An empty box rebinds the whole list through BindGrid(), which keeps the stored sort; any
    ''' other text goes to the search overload as typed, spaces included.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Dim strsearch As String = txtSearch.Text.ToString()

        If strsearch.Length > 0 Then
            Grd.DataSource = BindGrid(strsearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()

    End Sub

    ''' <summary>
    ''' Employees return to Dashboard.aspx and client employees to TimesheetApproval.aspx; for any
    ''' other session type no redirect happens and the page simply posts back.
    ''' </summary>
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
            Response.Redirect("Dashboard.aspx")
        ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
            Response.Redirect("TimesheetApproval.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Sends the rows as an HTML table under a .doc name with a Word content type. A fresh DataGrid
    ''' with generated columns is filled from the strFieldWithoutId query. The file therefore holds
    ''' every row the query returns, without the sequence filter, search, sort or paging of the
    ''' on-screen grid.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim response As HttpResponse = System.Web.HttpContext.Current.Response
        ' Clearing first drops any page output buffered so far, so the file contains only the
        ' rendered table.
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        ' The attachment disposition makes the browser save the response as GridViewExport.doc
        ' instead of displaying it.
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                ' A standalone grid that is never added to the page, rendered straight into the
                ' StringWriter.
                Dim Grid As New DataGrid

                Try

                    If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
                        Grid.DataSource = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
                    ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
                        Grid.DataSource = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
                    End If


                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")

                End Try

                Grid.DataBind()
                Grid.RenderControl(hw)
                response.Write(sw.ToString())
                ' Ending the response stops the page lifecycle here, so no page markup is written
                ' after the file.
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern as btnWord_Click, with an Excel content type and a .xls name; the file content
    ''' is the same rendered HTML table.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click

        Dim response As HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim Grid As New DataGrid

                Try

                    If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
                        Grid.DataSource = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
                    ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
                        Grid.DataSource = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
                    End If


                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")

                End Try

                Grid.DataBind()
                Grid.RenderControl(hw)
                response.Write(sw.ToString())
                response.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Renders the same standalone grid to HTML and converts it with iTextSharp's HTMLWorker into
    ''' an A4 PDF written straight to the response stream. The order matters: the PdfWriter must be
    ''' attached before Open, content can be parsed in only after Open, and Close writes the
    ''' finished document before the response ends.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click

        '      ** For better result export into PDF use
        '      iTextSharp.dll
        '      itextsharp.xmlworker.dll (for HTML support for PDF rendering)

        Dim response As HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim Grid As New DataGrid

                Try

                    If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
                        Grid.DataSource = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
                    ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
                        Grid.DataSource = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
                    End If


                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")

                End Try

                Grid.DataBind()

                Grid.RenderControl(hw)

                ' The rendered HTML reaches the parser through a StringReader.
                Dim sr As New StringReader(sw.ToString())

                ' A4 page with margins of 10 points left, right and top, and 0 at the bottom.
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDoc, response.OutputStream)

                pdfDoc.Open()

                ' HTMLWorker turns the table markup into PDF elements and adds them to pdfDoc as
                ' it parses.
                htmlparser.Parse(sr)

                ' Close completes the PDF on the output stream; ending the response before this
                ' would leave a truncated file.
                pdfDoc.Close()

                response.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Writes the query rows as comma-separated text under a .csv name. The header line lists the
    ''' column names, and each data line holds the quoted values; both put a comma after every
    ''' field, the last included, and end with CRLF. A description of Say "hi" is written as "Say
    ''' ""hi""", followed by the next field.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click


        Response.Clear()
        ' Buffering holds the whole text until the Flush below.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' Starts as an empty table, so if neither user type matches, the file holds just a line
        ' break.
        Dim dtCSV As New DataTable
        Dim sb As New StringBuilder
        Try

            If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
                dtCSV = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
            ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
                dtCSV = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovalDataTable(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, "", 0, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin, False, True)
            End If


        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try
        Dim i As Integer
        For i = 0 To dtCSV.Columns.Count - 1

            ' Column names, which are the aliases from strFieldWithoutId, are written without
            ' quotes.
            sb.Append(dtCSV.Columns(i).ColumnName + ","c)

        Next

        sb.Append(vbCr & vbLf)

        Dim j As Integer
        For j = 0 To dtCSV.Rows.Count - 1

            Dim k As Integer
            For k = 0 To dtCSV.Columns.Count - 1

                ' Values are written in double quotes, with inner quotes doubled, so a comma
                ' inside a value, such as the thousands separator in Amount, stays in its field.
                sb.Append("""" & dtCSV.Rows(j)(k).ToString().Replace("""", """""") & """" & ","c)

            Next
            sb.Append(vbCr & vbLf)
        Next
        ' Flush sends the buffered text, and End stops the page so no markup is appended to the
        ' file.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()

    End Sub

    ''' <summary>
    ''' Sends the claimant the approval mail when that notification is switched on for the
    ''' approver's account. The parameters travel as a string of tags inside &lt;Parameter&gt;,
    ''' built by concatenation from the arguments. Both branches do the same work; they differ in
    ''' the session object that supplies the account and time zone.
    ''' </summary>
    Private Sub SendEmail(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dcAmount As Decimal, ByVal strDescription As String, ByVal strProjectName As String, ByVal strSymbol As String)

        Dim EmailNotificationAccounts As New TTS.EmailNotificationAccounts

        If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
            ' Checked against the approver's account, not the claimant's; when the check returns
            ' False, no mail is built and nothing else happens.
            If EmailNotificationAccounts.IsEmailNotificationSend("42b762c3-5b55-407a-b7ae-2aeede3a56b4", Session("ses_objEmployee").AccountId.ToString) Then 'ExpenseClaimApproved
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("42b762c3-5b55-407a-b7ae-2aeede3a56b4") 'ExpenseClaimApproved
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae") 'Employee

                    ' Now is the server's local time; ConvertTime moves it into the approver's
                    ' time zone from the session. FindSystemTimeZoneById throws for an id the
                    ' system does not know, which lands in the Catch and redirects to the error
                    ' page.
                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & strFullName & "</Name>"

                    ' Concatenating the Decimal uses the current culture, so the decimal mark in
                    ' the mail follows the server's culture setting.
                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    ' Hands the message to TTS.eLib.Process with the approver's account id; the
                    ' three trailing arguments are the same constants in all four mail methods.
                    TTS.eLib.Process(msg, Session("ses_objEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If
        ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
            If EmailNotificationAccounts.IsEmailNotificationSend("42b762c3-5b55-407a-b7ae-2aeede3a56b4", Session("ses_objClientEmployee").AccountId.ToString) Then 'ExpenseClaimApproved
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("42b762c3-5b55-407a-b7ae-2aeede3a56b4") 'ExpenseClaimApproved
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae") 'Employee

                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & strFullName & "</Name>"

                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    TTS.eLib.Process(msg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as SendEmail for the rejection template: the claimant is told the claim was
    ''' rejected, using the same five parameters and the same account-level switch.
    ''' </summary>
    Private Sub SendEmailRejected(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dcAmount As Decimal, ByVal strDescription As String, ByVal strProjectName As String, ByVal strSymbol As String)

        Dim EmailNotificationAccounts As New TTS.EmailNotificationAccounts

        If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
            ' The rejection notice has its own switch, so an account can have approval mails on
            ' and rejection mails off, or the reverse.
            If EmailNotificationAccounts.IsEmailNotificationSend("089090fd-029f-4120-bda0-1e668a459e7f", Session("ses_objEmployee").AccountId.ToString) Then 'ExpenseClaimRejected
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("089090fd-029f-4120-bda0-1e668a459e7f") 'ExpenseClaimRejected
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae") 'Employee

                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & strFullName & "</Name>"

                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    TTS.eLib.Process(msg, Session("ses_objEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If
        ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
            If EmailNotificationAccounts.IsEmailNotificationSend("089090fd-029f-4120-bda0-1e668a459e7f", Session("ses_objClientEmployee").AccountId.ToString) Then 'ExpenseClaimRejected
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("089090fd-029f-4120-bda0-1e668a459e7f") 'ExpenseClaimRejected
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae") 'Employee

                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & strFullName & "</Name>"

                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    TTS.eLib.Process(msg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the rejecting user a copy; the caller passes the session user's own id as recipient.
    ''' Unlike the claimant mails, Name carries the session user's FullName, and the claimant's name
    ''' moves to a separate FullName tag. The client-employee branch sets its own template id and
    ''' the ClientEmployee recipient type.
    ''' </summary>
    Private Sub SendEmailRejectedToRejector(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dcAmount As Decimal, ByVal strDescription As String, ByVal strProjectName As String, ByVal strSymbol As String)

        Dim EmailNotificationAccounts As New TTS.EmailNotificationAccounts

        If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
            If EmailNotificationAccounts.IsEmailNotificationSend("604661ca-c0b8-404d-bbd8-f98c99e53243", Session("ses_objEmployee").AccountId.ToString) Then 'NotificationYouExpenseClaimRejected
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("604661ca-c0b8-404d-bbd8-f98c99e53243") 'NotificationYouExpenseClaimRejected
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae") 'Employee

                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & Session("ses_objEmployee").FullName & "</Name>"

                    str = str & "<FullName>" & strFullName & "</FullName>"

                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    TTS.eLib.Process(msg, Session("ses_objEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If
        ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
            If EmailNotificationAccounts.IsEmailNotificationSend("604661ca-c0b8-404d-bbd8-f98c99e53243", Session("ses_objClientEmployee").AccountId.ToString) Then 'NotificationYouExpenseClaimRejected
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("935c52ed-d22b-46c9-8e46-22b80bf35607") 'NotificationYouExpenseClaimRejected
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("d9a37912-284f-4efb-bd12-51e8fedd7190") 'ClientEmployee

                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & Session("ses_objClientEmployee").FullName & "</Name>"

                    str = str & "<FullName>" & strFullName & "</FullName>"

                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    TTS.eLib.Process(msg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Approval counterpart of SendEmailRejectedToRejector: the approving user receives a copy with
    ''' their own name in Name and the claimant's in FullName. The client-employee branch again
    ''' switches the template id and recipient type.
    ''' </summary>
    Private Sub SendEmailToApprover(ByVal gudEmployeeId As Guid, ByVal strFullName As String, ByVal dcAmount As Decimal, ByVal strDescription As String, ByVal strProjectName As String, ByVal strSymbol As String)

        Dim EmailNotificationAccounts As New TTS.EmailNotificationAccounts

        If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then
            If EmailNotificationAccounts.IsEmailNotificationSend("8aabf837-6bf7-429e-ad3f-279e16a961ea", Session("ses_objEmployee").AccountId.ToString) Then 'NotificationYouExpenseClaimApproved
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("8aabf837-6bf7-429e-ad3f-279e16a961ea") 'NotificationYouExpenseClaimApproved
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae") 'Employee

                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & Session("ses_objEmployee").FullName & "</Name>"

                    str = str & "<FullName>" & strFullName & "</FullName>"

                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    TTS.eLib.Process(msg, Session("ses_objEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If
        ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then
            If EmailNotificationAccounts.IsEmailNotificationSend("8aabf837-6bf7-429e-ad3f-279e16a961ea", Session("ses_objClientEmployee").AccountId.ToString) Then 'NotificationYouExpenseClaimApproved
                Try
                    Dim msg As New TTS.OutgoingMessage
                    Dim str As String = "<Parameter>"
                    msg.EmailTemplateId = New Guid("79597968-19b4-4875-af4c-cfcef22e0b77") 'NotificationYouExpenseClaimApproved
                    msg.RecipientId = gudEmployeeId
                    msg.RecipientTypeId = New Guid("d9a37912-284f-4efb-bd12-51e8fedd7190") 'ClientEmployee

                    msg.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))

                    str = str & "<Name>" & Session("ses_objClientEmployee").FullName & "</Name>"

                    str = str & "<FullName>" & strFullName & "</FullName>"

                    str = str & "<TotalAmount>" & dcAmount & "</TotalAmount>"
                    str = str & "<Description>" & strDescription & "</Description>"
                    str = str & "<ProjectName>" & strProjectName & "</ProjectName>"
                    str = str & "<Symbol>" & strSymbol & "</Symbol>"

                    msg.ParameterString = str & "</Parameter>"
                    TTS.eLib.Process(msg, Session("ses_objClientEmployee").AccountId.ToString, False, "", False)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Checks every grid row and returns False if any row with Approved or Rejected chosen has an
    ''' empty comment; rows with neither choice are not checked. The loop does not stop at the first
    ''' failure, so every such row shows its warning in the same postback. A comment of only spaces
    ''' passes, since the text is compared with "" as typed.
    ''' </summary>
    Public Function CheckVal() As Boolean

        CheckVal = True

        Dim i As Integer

        For i = 0 To Grd.Rows.Count - 1


            Dim IsCheckedApproved As Boolean = CType(Grd.Rows(i).FindControl("rbApproved"), RadioButton).Checked
            Dim IsCheckedRejected As Boolean = CType(Grd.Rows(i).FindControl("rbRejected"), RadioButton).Checked

            Dim txtCommentApp As TextBox = CType(Grd.Rows(i).FindControl("txtApprovalComment"), TextBox)
            Dim lblWarning As Label = CType(Grd.Rows(i).FindControl("lblWarning"), Label)


            If IsCheckedApproved Or IsCheckedRejected Then

                If txtCommentApp.Text.ToString() = "" Then
                    lblWarning.Visible = True
                    CheckVal = False
                End If
            End If

        Next

    End Function

    ''' <summary>
    ''' Saves the choices of every row with Approved or Rejected selected, then reloads the grid;
    ''' nothing is saved if CheckVal fails, so the warnings stay on screen with the user's input.
    ''' For each chosen row the approval is loaded by the id in its
    ''' labAccountExpenseDetailApprovalId label and saved at the first sequence level that has rows
    ''' for this user. If the follow-up lookup then finds no approval rows, the whole claim is
    ''' closed with the same status and the mails are sent.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim bolOk As Boolean = CheckVal()

        If bolOk Then

            Dim i As Integer
            For i = 0 To Grd.Rows.Count - 1


                Dim objAccountExpenseDetailApproval As New TTS.AccountExpenseDetailApproval

                Dim strID As String = ""
                Dim strAccountExpenseDetailId As String = ""
                Dim strAccountExpenseId As String = ""

                strID = CType(Grd.Rows(i).FindControl("labAccountExpenseDetailApprovalId"), Label).Text

                Dim IsCheckedApproved As Boolean = CType(Grd.Rows(i).FindControl("rbApproved"), RadioButton).Checked
                Dim IsCheckedRejected As Boolean = CType(Grd.Rows(i).FindControl("rbRejected"), RadioButton).Checked

                Dim txtCommentApp As String = CType(Grd.Rows(i).FindControl("txtApprovalComment"), TextBox).Text
                Dim txtApprovalComment As TextBox = CType(Grd.Rows(i).FindControl("txtApprovalComment"), TextBox)
                Dim lblWarning As Label = CType(Grd.Rows(i).FindControl("lblWarning"), Label)

                If IsCheckedApproved Or IsCheckedRejected Then

                    Try

                        Dim SaveAccountExpenseDetailApproval As Boolean = False
                        ' The loaded approval supplies the AccountExpenseId for the sequence
                        ' lookups, and its detail and expense ids are kept for the closing check
                        ' below.
                        objAccountExpenseDetailApproval = objAccountExpenseDetailApprovals.GetById(strID)
                        strAccountExpenseDetailId = objAccountExpenseDetailApproval.AccountExpenseDetailId.ToString
                        strAccountExpenseId = objAccountExpenseDetailApproval.AccountExpenseId.ToString


                        ' Levels 1 to 5 are tried in turn, and the chain stops at the first call
                        ' that saves something. Example: if this user has approval rows for the
                        ' expense only at sequence 3, calls 1 and 2 return False, call 3 updates
                        ' those rows and returns True, and 4 and 5 are not tried. Higher levels
                        ' are not tried, and if none of the five finds rows, nothing is saved for
                        ' this row.
                        SaveAccountExpenseDetailApproval = SaveAccountExpenseDetailApprovalBySequence(objAccountExpenseDetailApproval, IsCheckedApproved, IsCheckedRejected, txtCommentApp, 1)

                        If Not SaveAccountExpenseDetailApproval Then
                            SaveAccountExpenseDetailApproval = SaveAccountExpenseDetailApprovalBySequence(objAccountExpenseDetailApproval, IsCheckedApproved, IsCheckedRejected, txtCommentApp, 2)
                        End If

                        If Not SaveAccountExpenseDetailApproval Then
                            SaveAccountExpenseDetailApproval = SaveAccountExpenseDetailApprovalBySequence(objAccountExpenseDetailApproval, IsCheckedApproved, IsCheckedRejected, txtCommentApp, 3)
                        End If

                        If Not SaveAccountExpenseDetailApproval Then
                            SaveAccountExpenseDetailApproval = SaveAccountExpenseDetailApprovalBySequence(objAccountExpenseDetailApproval, IsCheckedApproved, IsCheckedRejected, txtCommentApp, 4)
                        End If

                        If Not SaveAccountExpenseDetailApproval Then
                            SaveAccountExpenseDetailApproval = SaveAccountExpenseDetailApprovalBySequence(objAccountExpenseDetailApproval, IsCheckedApproved, IsCheckedRejected, txtCommentApp, 5)
                        End If

                        ' The claim is checked for completion only after a save; a row with
                        ' nothing saved still reaches the update message below.
                        If SaveAccountExpenseDetailApproval Then

                            If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then

                                ' Looks up approval rows for this detail line and expense with the
                                ' status id and the approver's account. A count of zero closes the
                                ' claim here; a non-zero count leaves the header and lines as they
                                ' are.
                                If objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovals(True, "", strAccountExpenseDetailId, "", #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, strAccountExpenseId, 0, "", "", "", "", "", "", "", "").Count = 0 Then

                                    Dim objAccountExpenseDetail As New TTS.AccountExpenseDetail
                                    Dim objArrAccountExpenseDetail As New ArrayList
                                    Dim objAccountExpense As New TTS.AccountExpense
                                    ' The expense header is loaded fresh and saved with the chosen
                                    ' status, the approver as modifier, and the modification time
                                    ' in the approver's zone.
                                    objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)

                                    ' Loads the expense's detail lines for this account so each
                                    ' can be given the same status below.
                                    objArrAccountExpenseDetail = objAccountExpenseDetails.GetAccountExpenseDetails(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, False, "", "", 0, "", 0, 0, "", False, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "")

                                    If IsCheckedApproved Then
                                        ' The header, the detail lines and the approval rows all
                                        ' receive the same pair of status ids, chosen by which
                                        ' radio button was selected.
                                        objAccountExpense.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                    ElseIf IsCheckedRejected Then
                                        objAccountExpense.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                    End If

                                    objAccountExpense.ModifyById = Session("ses_objEmployee").EmployeeId
                                    objAccountExpense.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                    objAccountExpenses.Save(objAccountExpense, False, True)

                                    ' For Each assigns into objAccountExpenseDetail, the variable
                                    ' declared above, so after the loop it holds the last detail
                                    ' line. The emails below carry that one line's Description,
                                    ' Project and Currency, and the sum of all lines' amounts.
                                    ' With lines of 10.00 and 25.00 the mail says 35.00. If the
                                    ' list is empty, the variable still holds the New instance
                                    ' created above.
                                    Dim dcTotalAmount As Decimal = 0
                                    For Each objAccountExpenseDetail In objArrAccountExpenseDetail

                                        If IsCheckedApproved Then
                                            objAccountExpenseDetail.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                            ' StatusChangeDate and ModificationDate each call Now
                                            ' separately, so they can differ slightly.
                                            objAccountExpenseDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                        ElseIf IsCheckedRejected Then
                                            objAccountExpenseDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                            objAccountExpenseDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                        End If

                                        objAccountExpenseDetail.ModifyById = Session("ses_objEmployee").EmployeeId
                                        objAccountExpenseDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                                        objAccountExpenseDetails.Save(objAccountExpenseDetail, False, True)
                                        dcTotalAmount += objAccountExpenseDetail.Amount

                                    Next
                                    If IsCheckedApproved Then
                                        ' Approved: the approving user gets the copy, and the
                                        ' claimant, reached through the last detail line's
                                        ' expense, gets the approval mail.
                                        SendEmailToApprover(Session("ses_objEmployee").EmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)
                                        SendEmail(objAccountExpenseDetail.AccountExpense.EmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)

                                    ElseIf IsCheckedRejected Then
                                        ' Rejected: the claimant's mail goes first, then the copy
                                        ' to the rejecting user.
                                        SendEmailRejected(objAccountExpenseDetail.AccountExpense.EmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)
                                        SendEmailRejectedToRejector(Session("ses_objEmployee").EmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)


                                    End If
                                End If


                            ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then

                                ' Client-employee version of the closing step, with the same
                                ' lookup, header and line updates and mails. The ids, account and
                                ' time zone come from Session("ses_objClientEmployee"), and
                                ' ClientEmployeeId is recorded as modifier.
                                If objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovals(True, "", strAccountExpenseDetailId, "", #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, strAccountExpenseId, 0, "", "", "", "", "", "", "", "").Count = 0 Then

                                    Dim objAccountExpenseDetail As New TTS.AccountExpenseDetail
                                    Dim objArrAccountExpenseDetail As New ArrayList
                                    Dim objAccountExpense As New TTS.AccountExpense
                                    objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)

                                    objArrAccountExpenseDetail = objAccountExpenseDetails.GetAccountExpenseDetails(True, "", strAccountExpenseId, "", "", "", "", "", #1/1/1900#, False, "", "", 0, "", 0, 0, "", False, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objClientEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "")

                                    If IsCheckedApproved Then
                                        objAccountExpense.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                    ElseIf IsCheckedRejected Then
                                        objAccountExpense.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                    End If

                                    objAccountExpense.ModifyById = Session("ses_objClientEmployee").ClientEmployeeId
                                    objAccountExpense.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                    objAccountExpenses.Save(objAccountExpense, False, True)

                                    Dim dcTotalAmount As Decimal = 0
                                    For Each objAccountExpenseDetail In objArrAccountExpenseDetail

                                        If IsCheckedApproved Then
                                            objAccountExpenseDetail.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                                            objAccountExpenseDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                        ElseIf IsCheckedRejected Then
                                            objAccountExpenseDetail.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                                            objAccountExpenseDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                        End If

                                        objAccountExpenseDetail.ModifyById = Session("ses_objClientEmployee").ClientEmployeeId
                                        objAccountExpenseDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                                        objAccountExpenseDetails.Save(objAccountExpenseDetail, False, True)
                                        dcTotalAmount += objAccountExpenseDetail.Amount

                                    Next
                                    If IsCheckedApproved Then
                                        ' The copy goes to the session user's ClientEmployeeId,
                                        ' while the claimant mail still goes to the EmployeeId on
                                        ' the expense.
                                        SendEmailToApprover(Session("ses_objClientEmployee").ClientEmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)
                                        SendEmail(objAccountExpenseDetail.AccountExpense.EmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)

                                    ElseIf IsCheckedRejected Then
                                        SendEmailRejected(objAccountExpenseDetail.AccountExpense.EmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)
                                        SendEmailRejectedToRejector(Session("ses_objClientEmployee").ClientEmployeeId, objAccountExpenseDetail.AccountExpense.Employee.FullName, dcTotalAmount, objAccountExpenseDetail.Description, objAccountExpenseDetail.Project.ProjectName, objAccountExpenseDetail.Currency.Symbol)


                                    End If

                                End If

                            End If

                        End If
                        ' Shown for every chosen row that completes without an exception, whether
                        ' or not any sequence level saved.
                        lblupdate.Visible = True

                    Catch ex As Exception
                        Session("ses_objException") = ex
                        ' A failure in any row sends the user to the error page; rows handled
                        ' earlier in the loop have already been saved.
                        Response.Redirect("ErrorPage.aspx")

                    End Try

                End If

            Next

            ' The grid is rebuilt from the database after all rows, so rows now removed by the
            ' sequence check disappear and the radio buttons and comments start empty.
            Call DataGrid()

        End If

    End Sub

    ''' <summary>
    ''' Finds each approval row of the current user for the given expense at sequence level
    ''' intSequence. It sets the chosen status, the comment and ApprovedOn in the user's time zone,
    ''' saves each row, and returns True if at least one was saved. The parameter is ByVal, so
    ''' reusing it as the For Each variable changes only the local reference and leaves the caller's
    ''' object untouched. The expense id is read from it for the query before the loop reassigns it.
    ''' </summary>
    Private Function SaveAccountExpenseDetailApprovalBySequence(ByVal objAccountExpenseDetailApproval As TTS.AccountExpenseDetailApproval, ByVal IsCheckedApproved As Boolean, ByVal IsCheckedRejected As Boolean, ByVal strComments As String, ByVal intSequence As Integer) As Boolean

        Dim objAccountExpenseDetailApprovalsSaved As New ArrayList
        SaveAccountExpenseDetailApprovalBySequence = False

        If Session("ses_object_type") = CByte(TTS.Enums.ObjectType.EmployeeUser) Then

            ' The level is passed as a byte; CByte throws for values above 255, and the callers
            ' pass 1 to 5.
            objAccountExpenseDetailApprovalsSaved = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovals(True, "", "", Session("ses_objEmployee").EmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objEmployee").AccountId.ToString, objAccountExpenseDetailApproval.AccountExpenseId.ToString, CByte(intSequence), "", "", "", "", "", "", "", "")
            For Each objAccountExpenseDetailApproval In objAccountExpenseDetailApprovalsSaved

                If IsCheckedApproved Then
                    objAccountExpenseDetailApproval.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                ElseIf IsCheckedRejected Then
                    objAccountExpenseDetailApproval.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                End If
                ' The same comment text is written to every approval row updated at this level.
                objAccountExpenseDetailApproval.Comments = strComments
                objAccountExpenseDetailApproval.ApprovedOn = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objAccountExpenseDetailApprovals.Save(objAccountExpenseDetailApproval, False, True)
                ' Set inside the loop, so an empty lookup leaves the result at the False assigned
                ' at the start.
                SaveAccountExpenseDetailApprovalBySequence = True

            Next

        ElseIf Session("ses_object_type") = CByte(TTS.Enums.ObjectType.ClientEmployeeUser) Then

            ' The ClientEmployeeId and its account replace the employee ids; everything else
            ' matches the branch above.
            objAccountExpenseDetailApprovalsSaved = objAccountExpenseDetailApprovals.GetAccountExpenseDetailApprovals(True, "", "", Session("ses_objClientEmployee").ClientEmployeeId.ToString, #1/1/1900#, "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5", "", "", Session("ses_objClientEmployee").AccountId.ToString, objAccountExpenseDetailApproval.AccountExpenseId.ToString, CByte(intSequence), "", "", "", "", "", "", "", "")
            For Each objAccountExpenseDetailApproval In objAccountExpenseDetailApprovalsSaved

                If IsCheckedApproved Then
                    objAccountExpenseDetailApproval.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
                ElseIf IsCheckedRejected Then
                    objAccountExpenseDetailApproval.StatusId = New Guid("8acad98c-b189-40fc-9448-625495d14b75")
                End If
                objAccountExpenseDetailApproval.Comments = strComments
                objAccountExpenseDetailApproval.ApprovedOn = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objClientEmployee").Timezone.TimeZoneValue))
                objAccountExpenseDetailApprovals.Save(objAccountExpenseDetailApproval, False, True)
                SaveAccountExpenseDetailApprovalBySequence = True

            Next

        End If

    End Function

    ''' <summary>
    ''' Has no Handles clause; because it is Protected, the page markup can attach it to a control's
    ''' click. It reloads the grid the same way as after an update.
    ''' </summary>
    Protected Sub btnRefresh_Click(sender As Object, e As EventArgs)
        Call DataGrid()
    End Sub
End Class
