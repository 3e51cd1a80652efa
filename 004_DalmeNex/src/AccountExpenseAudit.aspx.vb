Imports GENERAL
Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Text
Imports System.IO
Imports System.Math
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.Mail
Imports System.Drawing.Color
Imports System.Web.UI.HtmlControls
Imports System.Text.RegularExpressions
Imports System.Exception
Imports System.ComponentModel
Imports System.Linq
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser

''' <summary>
''' Code-behind for a page that shows two audit histories for one expense sheet: changes to the
''' sheet itself in Grd and changes to its entries in GrdDetail. Each grid has its own paging,
''' sorting, text search and export handlers, and both read the sheet id taken from the query string
''' in Page_Load.
''' </summary>
Public Class AccountExpenseAudit
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Filled in Page_Load from the current employee's account and read only on the first load, to
    ''' set both grids' page size.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Set from the query string at the start of every request; every query on the page filters by
    ''' it, so it must be assigned before any grid or export handler runs.
    ''' </summary>
    Dim strAccountExpenseId As String
    Dim objAccountExpenseAudit As New TTS.AccountExpenseAudit
    Dim objAccountExpenseAudits As New AccountExpenseAudits
    Dim objAccountExpense As New TTS.AccountExpense
    Dim objAccountExpenses As New AccountExpenses
    Dim objAccountExpenseDetailAudit As New AccountExpenseDetailAudit
    Dim objAccountExpenseDetailAudits As New AccountExpenseDetailAudits
    ''' <summary>
    ''' Holds the most recently fetched sheet-audit table; DataGrid and both BindGrid overloads
    ''' overwrite it on each call.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Columns for the on-screen sheet grid. The update date is converted to text, so it shows
    ''' without a time part and can be matched by the LIKE search in BindGrid(strSearch).
    ''' </summary>
    Dim strField() As String = {"tblAccountExpenseAudit.AccountExpenseAuditId", _
                                " LEFT(CONVERT(VARCHAR,tblAccountExpenseAudit.UpdateDate, 107), 12) as UpdateDate", _
                                "tblAccountExpenseAudit.FieldName", _
                                "tblAccountExpenseAudit.OldValue", _
                                "tblAccountExpenseAudit.NewValue", _
                                "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}
    ''' <summary>
    ''' Same columns as strField minus the audit id; the Word, Excel, PDF and CSV exports use this
    ''' list, so their files carry no id column.
    ''' </summary>
    Dim strFieldWithoutId() As String = {" LEFT(CONVERT(VARCHAR,tblAccountExpenseAudit.UpdateDate, 107), 12) as UpdateDate", _
                                "tblAccountExpenseAudit.FieldName", _
                                "tblAccountExpenseAudit.OldValue", _
                                "tblAccountExpenseAudit.NewValue", _
                                "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}
    ''' <summary>
    ''' A LEFT OUTER JOIN keeps audit rows even when the updater has no employee row; NameUpdateBy
    ''' is then null. ISNULL on MiddleInitial stops a missing middle initial alone from nulling the
    ''' whole name.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblEmployee on tblAccountExpenseAudit.UpdateById = tblEmployee.EmployeeId"}
    ''' <summary>
    ''' Detail counterpart of dt, overwritten by DataGridDetail and both BindGridDetail overloads.
    ''' </summary>
    Dim dtDetail As New DataTable
    Dim strFieldDetail() As String = {"tblAccountExpenseDetailAudit.AccountExpenseDetailAuditId", _
                                        "LEFT(CONVERT(VARCHAR,tblAccountExpenseDetailAudit.UpdateDate, 107), 12) as UpdateDate", _
                                       "tblProject.ProjectName as ProjectName", _
                                       "tblExpense.Name as ExpenseName", _
                                       "tblAccountExpenseDetailAudit.Amount", _
                                       "tblAccountExpenseDetailAudit.FieldName", _
                                       "tblAccountExpenseDetailAudit.OldValue", _
                                       "tblAccountExpenseDetailAudit.NewValue", _
                                       "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}
    Dim strFieldWithoutIdDetail() As String = {"LEFT(CONVERT(VARCHAR,tblAccountExpenseDetailAudit.UpdateDate, 107), 12) as UpdateDate", _
                                       "tblProject.ProjectName as ProjectName", _
                                       "tblExpense.Name as ExpenseName", _
                                       "tblAccountExpenseDetailAudit.Amount", _
                                       "tblAccountExpenseDetailAudit.FieldName", _
                                       "tblAccountExpenseDetailAudit.OldValue", _
                                       "tblAccountExpenseDetailAudit.NewValue", _
                                       "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}
    ''' <summary>
    ''' All three joins are outer, so an entry audit row still appears when its project, expense
    ''' type or updater has no match; the matching columns are then null.
    ''' </summary>
    Dim strJoinDetail() As String = {" LEFT OUTER JOIN tblProject on tblAccountExpenseDetailAudit.ProjectId = tblProject.ProjectId", _
                                      " LEFT OUTER JOIN tblExpense on tblAccountExpenseDetailAudit.ExpenseId = tblExpense.ExpenseId", _
                                      " LEFT OUTER JOIN tblEmployee on tblAccountExpenseDetailAudit.UpdateById = tblEmployee.EmployeeId"}
    ''' <summary>
    ''' Runs three access checks in order, each ending the response on failure: there must be a
    ''' session, a sheet id in the query string, and the sheet must belong to the signed-in
    ''' employee's account. Grids are filled only on the first load; postbacks rebuild them in the
    ''' event handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Redirect already ends the response by default; the explicit End makes sure nothing below
        ' runs without a session.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strAccountExpenseId = Request.QueryString("AccountExpenseId")
        ' In VB, comparing a String to Nothing also treats an empty string as equal, so both a
        ' missing and an empty AccountExpenseId parameter get this message.
        If strAccountExpenseId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        objAccountExpense = objAccountExpenses.GetById(strAccountExpenseId)
        ' Compares the sheet's owning account with the session employee's account, converted to a
        ' Guid. A malformed account id string makes the Guid constructor throw rather than fall
        ' through to the message.
        If objAccountExpense.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        LoadTag()
        ' Registered on every request, including postbacks, so the client-side table setup runs
        ' again after each partial or full rebind.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        If Not IsPostBack Then
            ' Set only on first load; GridView keeps PageSize in view state, so later postbacks
            ' reuse it without rereading preferences.
            Me.Grd.PageSize = GeneralPreferences.PageSize.Size
            Me.GrdDetail.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag
            tagNavigation = Page.FindControl("tagNavigation")
            With tagNavigation
                .AddLink("My Expense Sheet", "AccountExpense.aspx")
                .AddLink("Expense Sheet Audit", "AccountExpenseAudit.aspx?AccountExpenseId=" & strAccountExpenseId)
            End With
            Dim tagMenu As MenuTag
            tagMenu = Page.FindControl("tagMenu")
            With tagMenu
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                .strMenuItem = "My Expense Sheet"
            End With
            ' Both grids are bound once here; after that, paging, sorting and searching each
            ' rebuild their grid from a fresh query.
            DataGrid()
            DataGridDetail()
        End If
    End Sub
    ''' <summary>
    ''' Needs objAccountExpense to be loaded first, which Page_Load does before calling it, because
    ''' all three headers are built from the sheet's Description.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags
        tagStartTags = Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag
        tagHeader = Page.FindControl("tagHeader")
        tagHeader.strHeader = objAccountExpense.Description & " - Expense Sheet Audit"

        Dim FormTagC1 As FormTagC
        FormTagC1 = Page.FindControl("FormTagC1")
        FormTagC1.strHeader = objAccountExpense.Description & " - Expense Entry Audit"

        Dim tagFormC As FormTagC
        tagFormC = Page.FindControl("tagFormC")
        tagFormC.strHeader = objAccountExpense.Description & " - Expense Sheet Audit"
    End Sub
    ''' <summary>
    ''' Initial fill of the sheet grid. With no rows, the grid binds empty and the label shows a
    ''' "none found" message instead.
    ''' </summary>
    Private Sub DataGrid()
        Try
            ' Passes the sheet id and the session account id along with strField and strJoin; the
            ' other arguments are fixed on every call. On failure the exception is stored in the
            ' session for ErrorPage.aspx, and the redirect ends the response so the binding below
            ' never runs.
            dt = objAccountExpenseAudits.GetAccountExpenseAuditDataTable("", strAccountExpenseId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count > 0 Then
            Me.lblNoRecordMessage.Visible = False
        Else
            Me.lblNoRecordMessage.Visible = True
            Me.lblNoRecordMessage.Text = "<br/>(No Expense Sheet Audit found)"
        End If
    End Sub
    ''' <summary>
    ''' Rebinds through BindGrid(), which applies any saved sort but no search filter. The search
    ''' box is cleared so it does not suggest a filter that is no longer applied.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Toggles direction when the same column is clicked again and resets to ascending for a new
    ''' column. For example, clicking FieldName gives " ASC", clicking it again gives " DESC", and
    ''' then clicking OldValue gives " ASC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If ViewState("sortExpr") = e.SortExpression Then
            If ViewState("sortExprType") IsNot Nothing Then
                If ViewState("sortExprType") = " DESC" Then
                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ' The leading space matters: BindGrid concatenates this onto the column name, so
            ' "FieldName" & " ASC" becomes the sort string "FieldName ASC".
            ViewState("sortExprType") = " ASC"
        End If
        ' Saved after the comparison above so the next click can tell whether the same column was
        ' clicked twice.
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ' Sorting rebinds without a filter, so the search text is cleared to match what the grid
        ' shows.
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Requeries the sheet audits and returns a view sorted by the saved expression, or the table's
    ''' default view when no column has been sorted yet.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvFirst As New DataView
        Try
            dt = objAccountExpenseAudits.GetAccountExpenseAuditDataTable("", strAccountExpenseId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            dvFirst = New DataView
            dvFirst.Table = dt
            ' Builds something like "NewValue DESC" from the two view-state entries written by
            ' Grd_Sorting.
            dvFirst.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dvFirst = dt.DefaultView
        End If
        Return dvFirst
    End Function
    ''' <summary>
    ''' Search overload: requeries, then keeps only rows in which any displayed text column contains
    ''' the search text. Any saved sort is dropped here, so search results come back in query order.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvFirst As New DataView
        Try
            dt = objAccountExpenseAudits.GetAccountExpenseAuditDataTable("", strAccountExpenseId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dvFirst = New DataView
        dvFirst.Table = dt
        dvFirst.Sort = String.Empty

        '变数定义
        Dim strFilter As String = strSearch
        Dim strValue As String = String.Empty
        '把所有非数字的项目移除strFilter，并输出为strValue
        strValue = New Regex("[^0-9]").Replace(strFilter, "")
        Dim intValue As Integer
        '把strValue转换成intValue，如果转换成功，返回True。
        Integer.TryParse(strValue, intValue)
        ' Escaping is required because the text is spliced into a DataView filter expression;
        ' without it, a quote would break the expression and % or * would act as wildcards.
        Dim strSearchEscaped As String = EscapeLikeValue(strSearch)
        ' Each column is wrapped in '%...%', so this is a contains match on UpdateDate, FieldName,
        ' OldValue, NewValue and NameUpdateBy, combined with Or. A search for "Amount" keeps any
        ' row where one of these contains that text.
        dvFirst.RowFilter = "UpdateDate LIKE '%" & strSearchEscaped & "%' Or FieldName LIKE '%" & strSearchEscaped & "%' Or OldValue LIKE '%" & strSearchEscaped & "%' Or NewValue LIKE '%" & strSearchEscaped & "%' Or NameUpdateBy LIKE '%" & strSearchEscaped & "%'"
        Return dvFirst
    End Function
    ''' <summary>
    ''' Escapes a value for use inside a quoted LIKE pattern in a DataView RowFilter. Wildcard and
    ''' bracket characters are wrapped in brackets, and single quotes are doubled. Example: "50%
    ''' O'Neil" becomes "50[%] O''Neil", which matches the literal text.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In strValue
            Select Case ch
                ' In RowFilter syntax a bracketed character is taken literally, so [%] and [*]
                ' match the symbols rather than any text, and [[] and []] match the brackets
                ' themselves.
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' An empty search box means no filter, so it takes the sort-aware overload; any text switches
    ''' to the filtering overload.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearchValue As String = txtSearch.Text.ToString()
        If strSearchValue.Length > 0 Then
            Grd.DataSource = BindGrid(strSearchValue)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
    End Sub
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("AccountExpense.aspx")
    End Sub
    ''' <summary>
    ''' Renders a throwaway DataGrid of all sheet-audit rows, not only the current page, to HTML and
    ''' sends it as a .doc attachment. Word opens the HTML table.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    ' Uses strFieldWithoutId so the id column does not appear in the exported
                    ' file.
                    dg.DataSource = objAccountExpenseAudits.GetAccountExpenseAuditDataTable("", strAccountExpenseId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Response.Write(sw.ToString())
                ' Ends the request here so the page's own markup is not appended to the download;
                ' the Using blocks still dispose the writers as the request unwinds.
                Response.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Same approach as the Word export: an HTML table rendered from a fresh query, served with an
    ''' Excel content type and an .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenseAudits.GetAccountExpenseAuditDataTable("", strAccountExpenseId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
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
    ''' Renders the audit rows to HTML, then has iTextSharp's HTMLWorker convert that HTML into an
    ''' A4 PDF written directly to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As StringWriter = New StringWriter()
            Using hw As HtmlTextWriter = New HtmlTextWriter(sw)
                'To Export all pages
                Dim dg As DataGrid = New DataGrid()
                Try
                    dg.DataSource = objAccountExpenseAudits.GetAccountExpenseAuditDataTable("", strAccountExpenseId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As StringReader = New StringReader(sw.ToString())
                'you can change page size according to your requirement
                Dim pdfDoc As Document = New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As HTMLWorker = New HTMLWorker(pdfDoc)
                ' The writer must be attached to the response stream before Open, so the PDF
                ' content goes straight into the HTTP response.
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                ' Parse must come between Open and Close; Close finishes the PDF so it is complete
                ' before the request ends.
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds the CSV by hand: a header line of column names, then one line per row. Every value is
    ''' quoted, and each line ends with a comma before CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' A local table that hides the page-level dt, so the export does not change the data the
        ' grid handlers use.
        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Try
            dt = objAccountExpenseAudits.GetAccountExpenseAuditDataTable("", strAccountExpenseId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append("""" & dt.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        ' The whole file is built in memory and written in one call; with buffering on, Flush then
        ' sends it before End stops the page from rendering.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Initial fill of the entry grid. It uses dtDetail and its own empty-result label, so the two
    ''' grids never share data or messages.
    ''' </summary>
    Private Sub DataGridDetail()
        Try
            ' Filters by the sheet id and the session account id; the other arguments are fixed.
            ' Failures go to ErrorPage.aspx the same way as for the sheet grid.
            dtDetail = objAccountExpenseDetailAudits.GetAccountExpenseDetailAuditDataTable("", "", strAccountExpenseId, #1/1/1900#, "", "", 0D, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldDetail, strJoinDetail)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        GrdDetail.DataSource = dtDetail
        GrdDetail.DataBind()
        If dtDetail.Rows.Count > 0 Then
            Me.lblNoRecordMessageDetail.Visible = False
        Else
            Me.lblNoRecordMessageDetail.Visible = True
            Me.lblNoRecordMessageDetail.Text = "<br/>(No Expense Entry Audit found)"
        End If
    End Sub
    ''' <summary>
    ''' Sort-aware requery for the entry grid. It reads its own view-state keys, so sorting one grid
    ''' never changes the other's order.
    ''' </summary>
    Private Function BindGridDetail() As DataView
        Dim dvFirst As New DataView
        Try
            dtDetail = objAccountExpenseDetailAudits.GetAccountExpenseDetailAuditDataTable("", "", strAccountExpenseId, #1/1/1900#, "", "", 0D, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldDetail, strJoinDetail)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExprDetail") IsNot Nothing Then
            dvFirst = New DataView
            dvFirst.Table = dtDetail
            dvFirst.Sort = ViewState("sortExprDetail") & ViewState("sortExprTypeDetail")
        Else
            dvFirst = dtDetail.DefaultView
        End If
        Return dvFirst
    End Function
    ''' <summary>
    ''' Filtering requery for the entry grid. Like BindGrid(strSearch), it clears any sort and
    ''' searches the displayed text columns.
    ''' </summary>
    Private Function BindGridDetail(ByVal strSearchDetail As String) As DataView
        Dim dvFirst As New DataView
        Try
            dtDetail = objAccountExpenseDetailAudits.GetAccountExpenseDetailAuditDataTable("", "", strAccountExpenseId, #1/1/1900#, "", "", 0D, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldDetail, strJoinDetail)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dvFirst = New DataView
        dvFirst.Table = dtDetail
        dvFirst.Sort = String.Empty

        'ÕË±¾»ý¶¨Òå
        Dim strFilter As String = strSearchDetail
        Dim strValue As String = String.Empty
        '°ÑËùÓÐ·ÇÊý×ÖµÄÏîÄ¿ÒÆ³ýstrFilter£¬²¢ÊäÔ­Îªstrvalue
        strValue = New Regex("[^0-9]").Replace(strFilter, "")
        Dim intValue As Integer
        '°ÑstrvalueªQªÜÉ¨intvalue£¬Í¦íÛªQªÜ§¹¦¨¡AªA¦^True
        Integer.TryParse(strValue, intValue)
        Dim strSearchEscaped As String = EscapeLikeValue(strSearchDetail)
        ' Adds ProjectName and ExpenseName to the contains search, so an entry can also be found
        ' by the project or expense type named in its audit row.
        dvFirst.RowFilter = "UpdateDate LIKE '%" & strSearchEscaped & "%' Or FieldName LIKE '%" & strSearchEscaped & "%' Or OldValue LIKE '%" & strSearchEscaped & "%' Or NewValue LIKE '%" & strSearchEscaped & "%' Or ProjectName LIKE '%" & strSearchEscaped & "%' Or ExpenseName LIKE '%" & strSearchEscaped & "%' Or NameUpdateBy LIKE '%" & strSearchEscaped & "%'"
        Return dvFirst
    End Function
    ''' <summary>
    ''' Pages without the search filter and clears the detail search box to match, as
    ''' Grd_PageIndexChanging does for the sheet grid.
    ''' </summary>
    Private Sub GrdDetail_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GrdDetail.PageIndexChanging
        GrdDetail.PageIndex = e.NewPageIndex
        GrdDetail.DataSource = BindGridDetail()
        GrdDetail.DataBind()
        txtSearchDetail.Text = ""
    End Sub
    ''' <summary>
    ''' Empty text restores the unfiltered, sort-aware view; any other text filters with
    ''' BindGridDetail(strSearchValueDetail).
    ''' </summary>
    Private Sub btnSearchDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchDetail.Click
        Dim strSearchValueDetail As String = txtSearchDetail.Text.ToString()
        If strSearchValueDetail.Length > 0 Then
            GrdDetail.DataSource = BindGridDetail(strSearchValueDetail)
        Else
            GrdDetail.DataSource = BindGridDetail()
        End If
        GrdDetail.DataBind()
    End Sub
    Private Sub btnbackDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnbackDetail.Click
        Response.Redirect("AccountExpense.aspx")
    End Sub
    ''' <summary>
    ''' CSV export of the entry audits, built the same way as btnCSV_Click but with the detail
    ''' columns and joins, without the id column.
    ''' </summary>
    Private Sub btnCSVDetail_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSVDetail.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Try
            ' The local dt shadows the page-level field; the page's dtDetail is not touched by
            ' this export.
            dt = objAccountExpenseDetailAudits.GetAccountExpenseDetailAuditDataTable("", "", strAccountExpenseId, #1/1/1900#, "", "", 0D, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutIdDetail, strJoinDetail)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)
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
    ''' Excel export of the entry audits: all rows from a fresh query rendered as an HTML table,
    ''' ending the response afterwards.
    ''' </summary>
    Private Sub btnExcelDetail_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcelDetail.Click
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenseDetailAudits.GetAccountExpenseDetailAuditDataTable("", "", strAccountExpenseId, #1/1/1900#, "", "", 0D, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutIdDetail, strJoinDetail)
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
    ''' PDF export of the entry audits. It follows the same Open, Parse, Close order on the response
    ''' stream as btnPDF_Click.
    ''' </summary>
    Private Sub btnPDFDetail_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDFDetail.Click
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As StringWriter = New StringWriter()
            Using hw As HtmlTextWriter = New HtmlTextWriter(sw)
                'To Export all pages
                Dim dg As DataGrid = New DataGrid()
                Try
                    dg.DataSource = objAccountExpenseDetailAudits.GetAccountExpenseDetailAuditDataTable("", "", strAccountExpenseId, #1/1/1900#, "", "", 0D, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutIdDetail, strJoinDetail)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As StringReader = New StringReader(sw.ToString())
                'you can change page size according to your requirement
                Dim pdfDoc As Document = New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As HTMLWorker = New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Word export of the entry audits, rendered from strFieldWithoutIdDetail so the entry audit id
    ''' column is left out.
    ''' </summary>
    Private Sub btnWordDetail_Click(sender As Object, e As ImageClickEventArgs) Handles btnWordDetail.Click
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenseDetailAudits.GetAccountExpenseDetailAuditDataTable("", "", strAccountExpenseId, #1/1/1900#, "", "", 0D, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutIdDetail, strJoinDetail)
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
    ''' Same ASC/DESC toggle as Grd_Sorting, but stored under the Detail view-state keys that
    ''' BindGridDetail reads.
    ''' </summary>
    Private Sub GrdDetail_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles GrdDetail.Sorting
        If ViewState("sortExprDetail") = e.SortExpression Then
            If ViewState("sortExprTypeDetail") IsNot Nothing Then
                If ViewState("sortExprTypeDetail") = " DESC" Then
                    ViewState("sortExprTypeDetail") = " ASC"
                ElseIf ViewState("sortExprTypeDetail") = " ASC" Then
                    ViewState("sortExprTypeDetail") = " DESC"
                End If
            End If
        Else
            ViewState("sortExprTypeDetail") = " ASC"
        End If
        ' Saved after the comparison so a second click on the same column flips the direction
        ' instead of resetting it.
        ViewState("sortExprDetail") = e.SortExpression
        GrdDetail.DataSource = BindGridDetail()
        GrdDetail.DataBind()
        txtSearchDetail.Text = ""
    End Sub
End Class
