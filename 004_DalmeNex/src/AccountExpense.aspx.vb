' Lists the signed-in employee's expense sheets in a GridView and lets the user search, sort, page
' and export them to Word, Excel, PDF or CSV, or copy a sheet. Every binding path calls
' objAccountExpenses.GetAccountExpenseDataTable with the session employee and account and then
' sorts or filters the result in memory through a DataView. The sort column and direction live in
' ViewState, so paging and sorting rebinds keep the last sort, while a search replaces it.
' Selecting a row copies that sheet and all its detail lines and opens the copy in
' AccountExpenseDetail.aspx. CheckForRole is re-run after each grid bind.
Imports System
Imports System.Data
Imports System.Web
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Web.UI.HtmlTextWriter
Imports System.Text
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports TTS
Public Class AccountExpense
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced on every load by the preferences that GeneralPreferencess.GetById returns for the
    ''' session account.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objAccountExpense As New TTS.AccountExpense
    Dim objAccountExpenses As New AccountExpenses
    Dim objAccountExpenseDetails As New AccountExpenseDetails
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared by DataGrid and both BindGrid overloads, each of which overwrites it with a fresh
    ''' query result on every bind.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Select list for the on-screen grid. Style 107 renders a date such as "Aug 27, 2014", which
    ''' LEFT(…, 12) keeps whole. Amount is built as text (symbol, space, separated number). The
    ''' aliases ExpenseDate, Description, Amount and StatusName are the names the search RowFilter
    ''' in BindGrid(strSearch) matches against, so renaming an alias breaks search.
    ''' </summary>
    Dim strField() As String = {"tblAccountExpense.AccountExpenseId", "LEFT(CONVERT(VARCHAR,tblAccountExpense.ExpenseDate, 107), 12) as ExpenseDate", "tblAccountExpense.Description", "(tblCurrency.Symbol + ' ' + dbo.F_AddThousandSeparators(tblAccountExpense.TotalReimbursement)) as  Amount", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns minus the id, used by all four exports so the key never appears in exported
    ''' files.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"LEFT(CONVERT(VARCHAR,tblAccountExpense.ExpenseDate, 107), 12) as ExpenseDate", "tblAccountExpense.Description", "(tblCurrency.Symbol + ' ' + dbo.F_AddThousandSeparators(tblAccountExpense.TotalReimbursement)) as  Amount", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Outer joins keep an expense row in the list even when it has no matching currency or status
    ''' row.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblCurrency on tblAccountExpense.ReimbursementCurrencyId = tblCurrency.CurrencyId", " LEFT OUTER JOIN tblStatus on tblAccountExpense.StatusId = tblStatus.StatusId"}
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '------------------------------------------------------------------------------------
        '   Check session
        '------------------------------------------------------------------------------------
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        '------------------------------------------------------------------------------------

        LoadTag()
        ' Registered on every request, postbacks included, so the client-side table setup runs
        ' again after each re-render of the grid.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        '------------------------------------------------------------------------------------
        '   Get pagesize from accountpreference
        '------------------------------------------------------------------------------------
        GeneralPreferences = GeneralPreferencess.GetById(Session.Item("ses_objEmployee").AccountId.ToString)
        ' Page size, navigation, menu and the first bind happen only on the initial GET. Later
        ' requests get their data from the event handlers, which rebind themselves.
        If IsPostBack = False Then

            Grd.PageSize = GeneralPreferences.PageSize.Size

            '------------------------------------------------------------------------------------
            '   Set tag setting
            '------------------------------------------------------------------------------------
            Dim tagNavigation1 As NavigationTag = Page.FindControl("tagNavigation")
            tagNavigation1.AddLink("My Expense Sheet", "AccountExpense.aspx")

            Dim tagMenu1 As MenuTag = Page.FindControl("tagMenu")
            tagMenu1.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"

            tagMenu1.strMenuItem = "My Expense Sheet"

            DataGrid()
        End If
    End Sub
    ''' <summary>
    ''' Hides grid columns by zero-based index, so 6 and 7 are the seventh and eighth columns
    ''' declared in the markup. Reordering those columns changes what gets hidden. Every bind path
    ''' calls this after DataBind.
    ''' </summary>
    Public Sub CheckForRole()
        ' check employee has managerial role
        If Session.Item("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            Grd.Columns(6).Visible = False
            Grd.Columns(7).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request. Each FindControl must find its control by id, otherwise the following
    ''' member access throws NullReferenceException.
    ''' </summary>
    Private Sub LoadTag()
        '------------------------------------------------------------------------------------
        '   Load tag
        '------------------------------------------------------------------------------------
        Dim tagStartTags As StartTags = Page.FindControl("tagStartTags")
        'Privileges
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = Page.FindControl("tagHeader")
        tagHeader.strHeader = "Expense Sheet"

        Dim tagFormC As FormTagC = Page.FindControl("tagFormC")
        tagFormC.strHeader = "Expense Sheet"
    End Sub

    ''' <summary>
    ''' Initial, unsorted bind. On a query failure the exception is stored in session for
    ''' ErrorPage.aspx, and the redirect ends the request before the grid is bound.
    ''' </summary>
    Private Sub DataGrid()
        Try
            ' Only employee id and account id are supplied. Every other criterion is passed as an
            ' empty string, 0 or #1/1/1900#. BindGrid and the exports repeat this exact argument
            ' list, so any change must be copied to them.
            dt = objAccountExpenses.GetAccountExpenseDataTable(True, "", Session.Item("ses_objEmployee").EmployeeId.ToString, "", #1/1/1900#, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session.Item("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()

        ' 27/08/2014 - check her role or manager
        CheckForRole()

        ' An empty result shows the message label instead of leaving a blank grid.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Expense Sheet found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Selection is used as a "copy" action: nothing stays selected. DataKeys is indexed by the
    ''' row's position on the current page, and the browser is sent to the detail page for the newly
    ''' created copy.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        Dim lblId As String = ""

        ' copy
        lblId = CopyExpense(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        ' send new id    
        Response.Redirect("AccountExpenseDetail.aspx?AccountExpenseId=" + lblId)
    End Sub

    ''' <summary>
    ''' Saves a copy of the sheet header first and then a copy of each of its detail lines pointing
    ''' at the new header. Returns the new header id taken from the object that Save returns.
    ''' </summary>
    Private Function CopyExpense(strAccountExpenseIdOld As String) As String
        Dim objExpenseOld As New TTS.AccountExpense
        Dim objExpenseNew As New TTS.AccountExpense
        Dim objExpenseDetailOld As New TTS.AccountExpenseDetail
        Dim objExpenseDetailNew As TTS.AccountExpenseDetail
        Dim arrExpenseDetails As New ArrayList

        ' get old data
        objExpenseOld = objAccountExpenses.GetById(strAccountExpenseIdOld)
        objExpenseNew = objExpenseOld.Copy(True)

        ' amend data
        objExpenseNew.AccountExpenseId = New Guid("{00000000-0000-0000-0000-000000000000}")
        ' The copy always starts in this fixed status, whatever status the original had.
        objExpenseNew.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")

        ' save
        Try
            ' Save's result replaces objExpenseNew, so its AccountExpenseId is the id that the
            ' details and the redirect use.
            objExpenseNew = objAccountExpenses.Save(objExpenseNew)

            ' Expense Detail
            arrExpenseDetails = objAccountExpenseDetails.GetAccountExpenseDetails(True, "", objExpenseOld.AccountExpenseId.ToString, "", "", "", "", "", #1/1/1900#, False, "", "", 0, "", 0, 0, "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                                                      objExpenseOld.AccountId.ToString)
        Catch ex As Exception
            Session.Item("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Walks every detail line of the original sheet, fetched for the original's account.
        For Each objExpenseDetailOld In arrExpenseDetails
            objExpenseDetailNew = New TTS.AccountExpenseDetail

            objExpenseDetailNew = objExpenseDetailOld.Copy(True)

            ' amend data
            objExpenseDetailNew.AccountExpenseDetailId = New Guid("{00000000-0000-0000-0000-000000000000}")
            ' Re-parents the copied line to the new header so the original sheet's lines stay
            ' untouched.
            objExpenseDetailNew.AccountExpenseId = objExpenseNew.AccountExpenseId

            ' save
            Try
                objAccountExpenseDetails.Save(objExpenseDetailNew, False)
            Catch ex As Exception
                Session.Item("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

        Next
        Return objExpenseNew.AccountExpenseId.ToString()
    End Function



    ''' <summary>
    ''' Rebinds through BindGrid(), which reapplies the stored sort. Clearing the search box keeps
    ''' it consistent with the now unfiltered list.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ' 27/08/2014 - check her role or manager
        CheckForRole()

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column again toggles between ASC and DESC, while a different column starts
    ''' at ASC. Example: Description gives " ASC", Description again gives " DESC", then Amount
    ''' gives " ASC". The leading space is needed because the value is appended straight onto the
    ''' column name.
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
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

        ' 27/08/2014 - check her role or manager
        CheckForRole()

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Requeries, then applies the ViewState sort if one exists, otherwise uses the table's default
    ''' unsorted view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView

        Try
            dt = objAccountExpenses.GetAccountExpenseDataTable(True, "", Session.Item("ses_objEmployee").EmployeeId.ToString, "", #1/1/1900#, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session.Item("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            ' Produces, for example, "Description DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If

        Return dv
    End Function

    ''' <summary>
    ''' Search view: any stored sort is dropped and rows are filtered by a substring match on the
    ''' four text columns.
    ''' </summary>
    Private Function BindGrid(strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objAccountExpenses.GetAccountExpenseDataTable(True, "", Session.Item("ses_objEmployee").EmployeeId.ToString, "", #1/1/1900#, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session.Item("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        Dim Str As String = strSearch
        Dim RegexObj As New Regex("[^0-9]")
        Str = RegexObj.Replace(Str, "")
        Dim intSearch As Integer
        Int32.TryParse(Str, intSearch)

        ' escape quotes and wildcards for the filter expression
        Dim sbFilter As New StringBuilder()
        ' Wraps [, ], * and % in brackets so the LIKE expression treats them literally, and
        ' doubles quotes to stay inside the string literal. Example: 50% o'clock becomes 50[%]
        ' o''clock.
        For Each chSearch As Char In strSearch
            Select Case chSearch
                Case "["c, "]"c, "*"c, "%"c
                    sbFilter.Append("[").Append(chSearch).Append("]")
                Case "'"c
                    sbFilter.Append("''")
                Case Else
                    sbFilter.Append(chSearch)
            End Select
        Next
        Dim strFilter As String = sbFilter.ToString()

        ' A row matches if any of the four columns contains the text. Example: "Aug" matches an
        ' ExpenseDate of "Aug 27, 2014". Because Amount is text, a search of "1,200" can match it
        ' too.
        dv.RowFilter = "ExpenseDate LIKE '%" & strFilter & "%' Or Description LIKE '%" & strFilter & "%' Or Amount LIKE '%" & strFilter & "%' Or StatusName LIKE '%" & strFilter & "%'"
        Return dv
    End Function

    ''' <summary>
    ''' Any non-empty text, including spaces only, is treated as a search. An empty box restores the
    ''' full list with the stored sort.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()

        If strSearch.Length() > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        CheckForRole()
    End Sub

    Private Sub btnback_Click(sender As Object, e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Renders a fresh DataGrid, not the page's GridView, so the file holds all rows unfiltered,
    ''' unsorted and unpaged. The HTML is sent under a .doc name, and End stops the normal page
    ''' output.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New IO.StringWriter
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenses.GetAccountExpenseDataTable(True, "", Session.Item("ses_objEmployee").EmployeeId.ToString, "", #1/1/1900#, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session.Item("ses_objException") = ex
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
    ''' Same approach as the Word export: the rendered HTML table is served under an .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New IO.StringWriter
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenses.GetAccountExpenseDataTable(True, "", Session.Item("ses_objEmployee").EmployeeId.ToString, "", #1/1/1900#, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session.Item("ses_objException") = ex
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
    ''' Renders the DataGrid to HTML and lets iTextSharp's HTMLWorker lay it out on A4 with 10-point
    ''' left, right and top margins and no bottom margin, writing straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New IO.StringWriter
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenses.GetAccountExpenseDataTable(True, "", Session.Item("ses_objEmployee").EmployeeId.ToString, "", #1/1/1900#, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session.Item("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached to the output stream before Open. Close must come
                ' before End so the finished PDF is flushed.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV by hand. Header names are unquoted and each is followed by a comma, so every
    ''' line ends with a trailing comma. Lines end with CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' Local table shadows the page-level dt, so this export leaves the field untouched.
        Dim dt As New DataTable
        Dim sb As New StringBuilder()
        Try
            dt = objAccountExpenses.GetAccountExpenseDataTable(True, "", Session.Item("ses_objEmployee").EmployeeId.ToString, "", #1/1/1900#, "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session.Item("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            ' Each value is quoted with inner quotes doubled. Example: He said "hi" is written as
            ' "He said ""hi""", including its trailing comma.
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append("""" + dt.Rows(i)(k).ToString().Replace("""", """""") + """" + ","c)
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Opens the detail page with no id, as opposed to the copy path, which passes
    ''' AccountExpenseId.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As System.EventArgs) Handles btnAdd.Click
        Response.Redirect("AccountExpenseDetail.aspx")
    End Sub
End Class
