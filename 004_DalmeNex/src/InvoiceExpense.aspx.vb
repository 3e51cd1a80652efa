' Shows the logged-in employee's account invoice expenses in a paged, sortable, searchable
' GridView and exports the same rows as Word, Excel, PDF or CSV downloads. Every data path calls
' GetInvoiceExpenseDataTable with the same fixed arguments and the account id from session,
' passing the column list and join fragments below. The field dt is refilled on each call and
' shared by DataGrid and both BindGrid overloads. Sort state lives in ViewState between postbacks,
' while search text is applied only when the search button is clicked.
Imports System.Data
Imports System.Data.SqlClient
Imports TTS
Imports System.IO
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports System.Web.UI
Imports System.Web
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser

Public Class InvoiceExpense
    Inherits System.Web.UI.Page
    'Declare Class Object
    Dim GeneralPreferences As New GeneralPreferences
    ''' <summary>
    ''' Repository used in Page_Load to fetch the account's preferences into GeneralPreferences,
    ''' which supplies the grid page size.
    ''' </summary>
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objInvoiceExpense As New TTS.InvoiceExpense
    Dim objInvoiceExpenses As New TTS.InvoiceExpenses
    'Declare Global Variable
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Refilled by each fetch rather than cached, so each bind reflects current database rows; the
    ''' CSV export uses its own local table instead.
    ''' </summary>
    Dim dt As New DataTable
#Region "Variable"
    'strField declare that which fields you want to show in gridview
    Private strField() As String = {" dbo.tblInvoiceExpense.InvoiceExpenseId", "dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName", " dbo.tblProject.ProjectName", "dbo.tblInvoiceExpense.Description AS ExpenseName", "dbo.tblExpenseType.Name AS ExpenseType", "dbo.tblInvoice.Description", " dbo.tblInvoice.InvoiceNo", "dbo.tblInvoiceExpense.BillableAmount AS Amount", "dbo.tblInvoice.PONumber", "LEFT(CONVERT(Varchar, dbo.tblInvoice.InvoiceDate, 106), 12) AS InvoiceDate"}
    ''' <summary>
    ''' Same list as strField minus InvoiceExpenseId, used by the Word, Excel and PDF exports so the
    ''' key column does not appear in those files.
    ''' </summary>
    Private strFieldWithoutId() As String = {"dbo.tblEmployee.FirstName + ' ' + ISNULL(dbo.tblEmployee.MiddleInitial, '') + ' ' + dbo.tblEmployee.LastName AS EmployeeName", " dbo.tblProject.ProjectName", "dbo.tblInvoiceExpense.Description AS ExpenseName", "dbo.tblExpenseType.Name AS ExpenseType", "dbo.tblInvoice.Description", " dbo.tblInvoice.InvoiceNo", "dbo.tblInvoiceExpense.BillableAmount AS Amount", "dbo.tblInvoice.PONumber", "LEFT(CONVERT(Varchar, dbo.tblInvoice.InvoiceDate, 106), 12) AS InvoiceDate"}

    ''' <summary>
    ''' Every fragment except the last ends with LEFT OUTER JOIN, so the pieces only form a valid
    ''' join chain when concatenated in this order; adding a table means appending the join keyword
    ''' to the previous last fragment.
    ''' </summary>
    Private strJoin() As String = {" LEFT JOIN   dbo.tblAccountExpense ON dbo.tblInvoiceExpense.AccountExpenseId = dbo.tblAccountExpense.AccountExpenseId LEFT OUTER JOIN", "dbo.tblEmployee ON dbo.tblAccountExpense.EmployeeId = dbo.tblEmployee.EmployeeId LEFT OUTER JOIN", "dbo.tblProject ON dbo.tblInvoiceExpense.ProjectId = dbo.tblProject.ProjectId LEFT OUTER JOIN", "dbo.tblInvoice ON dbo.tblInvoiceExpense.InvoiceId = dbo.tblInvoice.InvoiceId LEFT OUTER JOIN", "dbo.tblExpenseType ON dbo.tblInvoiceExpense.ExpenseTypeId = dbo.tblExpenseType.ExpenseTypeId"}
#End Region
#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sessions without ses_object_type are sent to login before any session object such as
        ' ses_objEmployee is dereferenced below.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        'Call function for tag details
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Runs on every request, including postbacks, because the preference lookup is not cached
        ' between requests.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())

        ' First-load setup only: page size, breadcrumb, menu highlighting and the initial bind;
        ' later postbacks rebind through the grid and button handlers.
        If Not IsPostBack Then

            Grd.PageSize = GeneralPreferences.PageSize().Size

            CType(Me.Page.FindControl("tagNavigation"), NavigationTag).AddLink("Invoice Expense", "InvoiceExpense.aspx")
            With CType(Me.Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Billing Invoice"
                .strMenuSub = "Invoice Expense"
            End With

            Call DataGrid()
        End If
    End Sub
#End Region
#Region "LoadTag"
    ''' <summary>
    ''' Runs on every request so the start tags apply file privileges and both header controls show
    ''' the page title on postbacks too.
    ''' </summary>
    Private Sub LoadTag()
        ' To set the values in the page tags
        With CType(Me.Page.FindControl("tagStartTags"), StartTags)
            .SetFilePrivileges()
        End With

        With CType(Me.Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = "Invoice Expense"
        End With

        With CType(Me.Page.FindControl("tagFormC"), FormTagC)
            .strHeader = "Invoice Expense"
        End With
    End Sub
#End Region
#Region "DataGrid"
    Private Sub DataGrid()

        Try
            ' The 1/1/1900 dates and empty strings are the fixed arguments shared by every fetch
            ' on this page; only the account id from session varies.
            dt = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", "", "", "", "", "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result still binds the grid, then shows the no-record label instead.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No InvoiceExpense found)"
        End If
    End Sub
#End Region
#Region "Grid Event"
    Private Sub Grd_SelectedIndexChanging(sender As Object, e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging

        ' Uses the selected row's data key to load the invoice expense record, then opens the
        ' invoice that record belongs to, not the expense itself.
        Dim InvoiceId As String = objInvoiceExpenses.GetById(Grd.DataKeys(e.NewSelectedIndex).Value.ToString).InvoiceId.ToString
        Response.Redirect("InvoiceEdit.aspx?InvoiceId=" & InvoiceId)
    End Sub
    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        ' Paging rebinds the unfiltered, sorted view, so clearing the search box keeps the text
        ' consistent with what the grid now shows.
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Clicking the same column toggles direction; a new column starts ascending. Example: Amount
    ''' clicked three times gives " ASC", " DESC", " ASC".
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting
        If ViewState("sortExpr") = e.SortExpression Then
            If (ViewState("sortExprType") IsNot Nothing) Then
                ' The leading space is part of the stored value because it is concatenated
                ' straight onto the column name, giving for example "Amount DESC".
                If (ViewState("sortExprType") = " DESC") Then
                    ViewState("sortExprType") = " ASC"
                Else
                    If (ViewState("sortExprType") = " ASC") Then
                        ViewState("sortExprType") = " DESC"
                    End If
                End If
            End If
        Else
            ViewState("sortExprType") = " ASC"
        End If
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub
#End Region

    ''' <summary>
    ''' Fetches fresh rows and applies the sort saved in ViewState; with no saved sort the table's
    ''' default view is returned unsorted.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim DV As New DataView
        Try
            dt = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", "", "", "", "", "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", strField, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            DV = New DataView()
            DV.Table = dt
            DV.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            DV = dt.DefaultView
        End If
        Return DV
    End Function
    ''' <summary>
    ''' Builds a filtered view over freshly fetched rows; Sort is cleared, so search results ignore
    ''' the saved sort order.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView

        Dim DV As New DataView
        Try
            dt = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", "", "", "", "", "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        DV = New DataView()
        DV.Table = dt
        DV.Sort = String.Empty


        Dim InstValue As String = strSearch
        Dim rgNumber As New Regex("[^0-9]")
        InstValue = rgNumber.Replace(InstValue, "")
        Dim n As Integer = 0
        Int32.TryParse(InstValue, n)
        ' Escapes the text for a DataView LIKE filter: quotes are doubled and [, ], * and % are
        ' wrapped in brackets so they match literally. Example: 50%'s becomes 50[%]''s.
        strSearch = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' Each condition matches the escaped text anywhere in its column, and a row is kept when
        ' any condition matches.
        DV.RowFilter = "Amount LIKE '%" & strSearch & "%' Or Description LIKE '%" & strSearch & "%' Or ExpenseName LIKE '%" & strSearch & "%' Or EmployeeName LIKE '%" & strSearch & "%' Or InvoiceDate LIKE '%" & strSearch & "%' Or ProjectName LIKE '%" & strSearch & "%' Or InvoiceNo. LIKE '%" & strSearch & "%' Or EmployeeName LIKE '%" & strSearch & "%' Or TaskName LIKE '%" & strSearch & "%' Or Date LIKE '%" & strSearch & "%' Or PONumber LIKE '%" & strSearch & "%' Or BillingRate LIKE '%" & strSearch & "%' Or TotalTime LIKE '%" & strSearch & "%' Or Billed LIKE '%" & strSearch & "%'"
        Return DV
    End Function
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Dim strSearch As String = txtSearch.Text.ToString()
        ' An empty search box falls back to the unfiltered view, keeping any saved sort.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
    End Sub
    ''' <summary>
    ''' Goes to the invoice edit page without an InvoiceId query string, unlike row selection.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Response.Redirect("InvoiceEdit.aspx")
    End Sub
#Region "Export to Word"
    ''' <summary>
    ''' Renders a new DataGrid, not the page grid, so the export has every row in one table without
    ''' paging, sorting or search filter applied.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        ' The body is HTML markup served under a Word content type and .doc name, so the client
        ' opens it in a word processor.
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim DG As New System.Web.UI.WebControls.DataGrid
                Try
                    DG.DataSource = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", "", "", "", "", "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                DG.DataBind()
                DG.RenderControl(hw)

                objResponse.Write(sw.ToString())
                ' Ending the response stops the page from rendering its own markup after the
                ' exported HTML.
                objResponse.[End]()
            End Using
        End Using
    End Sub
#End Region
#Region "Export to Excel"
    ''' <summary>
    ''' Same approach as the Word export: the HTML table is sent under an Excel content type with a
    ''' .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim DG As New System.Web.UI.WebControls.DataGrid
                Try
                    DG.DataSource = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", "", "", "", "", "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                DG.DataBind()
                DG.RenderControl(hw)

                objResponse.Write(sw.ToString())
                ' Without this call the rest of the page's HTML would be appended to the
                ' downloaded file.
                objResponse.[End]()
            End Using
        End Using
    End Sub
#End Region
#Region "Export to PDF"
    ''' <summary>
    ''' Renders the grid to HTML, then has iTextSharp's HTMLWorker parse that HTML into an A4 PDF
    ''' written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim DG As New System.Web.UI.WebControls.DataGrid
                Try
                    DG.DataSource = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", "", "", "", "", "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                DG.DataBind()
                DG.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                ' Margins in points are left 10, right 10, top 10 and bottom 0.
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)

                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open, and Parse can only add content to an
                ' open document.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Close finishes the PDF and writes its remaining bytes before the response is
                ' ended.
                pdfDoc.Close()
                objResponse.[End]()

            End Using
        End Using
    End Sub
#End Region
#Region "Export to CSV"
    ''' <summary>
    ''' Builds the CSV by hand from the full column list, including InvoiceExpenseId, so it has one
    ''' more column than the other exports.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' Local table shadows the page field, so this export does not change dt.
        Dim dt As New DataTable
        Try
            dt = objInvoiceExpenses.GetInvoiceExpenseDataTable(True, "", "", "", "", "", "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim sb As New StringBuilder()
        ' Header names are written unquoted, each followed by a comma, so every line ends with a
        ' trailing comma.
        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator  
            sb.Append(dt.Columns(k).ColumnName & ",")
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
        ' Flush sends the buffered CSV before End stops the page from adding its own markup.
        Response.Flush()
        Response.[End]()
    End Sub
#End Region

    ''' <summary>
    ''' Redirects to this same page, so the next request is not a postback and Page_Load's
    ''' first-load branch rebinds with sort and search state cleared.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Response.Redirect("InvoiceExpense.aspx")
    End Sub
End Class
