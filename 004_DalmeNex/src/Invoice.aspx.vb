' Lists the invoices of the logged-in employee's account in a GridView and lets the user page,
' sort and search them, export them as Word, Excel, PDF or CSV files, and set a fixed status on an
' invoice together with its expenses and timesheets. Every refresh calls GetInvoiceDataTable again
' with the same argument list, so the grid is never filtered on the server. The sort column and
' direction live in ViewState under "sortExpr" and "sortExprType", which the Sorting handler
' writes and the parameterless BindGrid reads. Every handler expects Session("ses_objEmployee") to
' be set, and Page_Load redirects to the login page first when the session holds no object type.
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS

Public Class Invoice
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load on every request by the preferences fetched for the employee's
    ''' account; the shown code reads only PageSize from it.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objInvoice As New TTS.Invoice
    Dim objInvoices As New Invoices
    Dim objInvoiceReceivables As New InvoiceReceivables
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared by DataGrid and both BindGrid overloads, each of which overwrites it with a fresh
    ''' query result; the CSV export declares its own local dt instead.
    ''' </summary>
    Dim dt As New DataTable
    'The fields to select
    Dim strField() As String = {"dbo.tblInvoice.InvoiceId", "dbo.tblInvoice.AccountId", "tblClient.ClientName", "LEFT (CONVERT (Varchar, dbo.tblInvoice.InvoiceDate, 106), 12) As InvoiceDate", _
                               " dbo.tblInvoice.Description", "dbo.tblInvoice.InvoiceNo", "dbo.tblInvoice.GrandTotal AS Amount"}

    'The fields to select
    Dim strFieldWithoutId() As String = {"tblClient.ClientName", "LEFT (CONVERT (Varchar, dbo.tblInvoice.InvoiceDate, 106), 12) As InvoiceDate", _
                               " dbo.tblInvoice.Description", "dbo.tblInvoice.InvoiceNo", "dbo.tblInvoice.GrandTotal AS Amount"}

    'The jointures
    Dim strJoin() As String = {"  LEFT OUTER JOIN tblClient ON tblInvoice.ClientId = tblClient.ClientId"}

#Region "General Purpose Section"

    ''' <summary>
    ''' Runs on every request, postbacks included, so the session check, tag setup and preference
    ''' lookup happen before any button or grid event handler runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Check user session
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            ' Ends the request so nothing below runs for a user without a session; without it the
            ' Session("ses_objEmployee") lookups would run with no employee.
            Response.End()
        End If
        LoadTag() 'Calling method to load tag

        ' Registered on every request, so the client function setupResponsiveTables runs again
        ' after each load.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(System.String), "setupResponsiveTables", "setupResponsiveTables();", True)

        'Display Default Page Record Setting
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Page size, navigation link, menu selection and the first bind are set only on the first
        ' load; later grid refreshes come from the paging, sorting, search and delete handlers.
        If Not IsPostBack Then
            'Show Default Page Record Settng
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag = Page.FindControl("tagNavigation")
            tagNavigation.AddLink("Invoices", "Invoice.aspx")
            Dim tagMenu As MenuTag = Page.FindControl("tagMenu")
            tagMenu.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
            tagMenu.strMenuItem = "Billing Invoice"
            DataGrid()
        End If
    End Sub

    ''' <summary>
    ''' Each FindControl uses a fixed control id. If a control with that id is not on the page, the
    ''' variable is Nothing and the member access on the next line throws.
    ''' </summary>
    Private Sub LoadTag()
        'FOR STARTTAGS USER CONTROL
        Dim tagstart As StartTags = Page.FindControl("tagStartTags")
        tagstart.SetFilePrivileges()

        'FOR HEADER USER CONTORL
        Dim tagHead As HeaderTag = Page.FindControl("tagHeader")
        tagHead.strHeader = "Invoices"

        'FOR HEADER USER CONTORL 1
        Dim tagFormc As FormTagC = Page.FindControl("tagFormC")
        tagFormc.strHeader = "Invoices"
    End Sub

    ''' <summary>
    ''' Binds the full list with no sort and no filter, ignoring any sort kept in ViewState; it is
    ''' used for the first load and after a status change.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objInvoices.GetInvoiceDataTable(True, "", 0, "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            ' Response.Redirect with only a URL ends the response, so the binding below does not
            ' run after a failed query.
            Response.Redirect("ErrorPage.aspx")
        End Try

        'binding grid
        Grd.DataSource = dt
        Grd.DataBind()

        ' Zero rows shows the "(No Invoices found)" message in place of an empty grid.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Invoices found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

#End Region

#Region "GridView Event"

    ''' <summary>
    ''' Rebinds through BindGrid() so the current sort is kept while paging. The search box is
    ''' cleared because the paged data is no longer filtered.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column again flips the direction, and a new column always starts
    ''' ascending. Example: click Amount for " ASC", click Amount again for " DESC", then click
    ''' ClientName for " ASC". The leading space matters because BindGrid joins the two values with
    ''' no separator.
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
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Queries again and, once a sort has been chosen, applies it through a new DataView. Example:
    ''' sortExpr "Amount" with " DESC" gives Sort "Amount DESC". Before any sort click it returns
    ''' the table's default view.
    ''' </summary>
    Private Function BindGrid() As System.Data.DataView
        Dim dv As New DataView
        Try
            dt = objInvoices.GetInvoiceDataTable(True, "", 0, "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Queries again and filters the rows in memory with a DataView RowFilter; any sort chosen
    ''' earlier is dropped because Sort is set to empty.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As System.Data.DataView
        Dim dv As New DataView

        Try
            dt = objInvoices.GetInvoiceDataTable(True, "", 0, "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        Dim strSearchFinal As String = strSearch
        Dim NonNumericChars As New System.Text.RegularExpressions.Regex("[^0-9]")
        strSearchFinal = NonNumericChars.Replace(strSearchFinal, "")
        Dim nFinalSearchNumeric As Integer
        Integer.TryParse(strSearchFinal, nFinalSearchNumeric)
        ' Escapes the text for the RowFilter LIKE syntax. A single quote is doubled so it stays
        ' inside the string literal, and [, ], * and % are wrapped in brackets so they match
        ' literally instead of acting as wildcards. Example: 50%'s becomes 50[%]''s.
        Dim sbSafeSearch As New System.Text.StringBuilder
        For Each ch As Char In strSearch
            Select Case ch
                Case "'"c
                    sbSafeSearch.Append("''")
                Case "["c, "]"c, "*"c, "%"c
                    sbSafeSearch.Append("[").Append(ch).Append("]")
                Case Else
                    sbSafeSearch.Append(ch)
            End Select
        Next
        Dim strSafeSearch As String = sbSafeSearch.ToString()
        ' Matches the text anywhere in four columns joined by Or. InvoiceDate can be compared as
        ' text because strField builds it with CONVERT as a string, and Amount is not searched.
        dv.RowFilter = "InvoiceDate LIKE '%" & strSafeSearch & "%' Or Description LIKE '%" & strSafeSearch & "%' Or InvoiceNo LIKE '%" & strSafeSearch & "%' Or ClientName LIKE '%" & strSafeSearch & "%'"
        Return dv
    End Function

    ''' <summary>
    ''' Text made only of spaces still counts as a search; an empty box falls back to the sorted,
    ''' unfiltered view.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
    End Sub

#End Region

#Region "Export To Excel,Csv,Pdf,Word"

    ''' <summary>
    ''' Renders a new DataGrid, not Grd, filled with the id-less field list as HTML, and sends that
    ''' markup under a Word content type and a .doc name. The file therefore has no paging, sorting
    ''' or search applied.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        ' Takes the current request's response into a local that hides the page's Response
        ' property for the rest of this handler.
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "

        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim Grid As New DataGrid

                Try
                    Grid.DataSource = objInvoices.GetInvoiceDataTable(True, "", 0, "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

                Grid.DataBind()
                Grid.RenderControl(hw)

                Response.Write(sw.ToString())
                ' Ends the request right after the grid markup, so the page's own HTML is not
                ' added to the download.
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Works like the Word export: the same HTML table from a new DataGrid is sent under an Excel
    ''' content type and a .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"

        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim Grid As New DataGrid

                Try
                    Grid.DataSource = objInvoices.GetInvoiceDataTable(True, "", 0, "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

                Grid.DataBind()
                Grid.RenderControl(hw)

                Response.Write(sw.ToString())
                Response.End()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the grid to HTML, then has iTextSharp's HTMLWorker parse that HTML into an A4
    ''' document written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"

        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim Grid As New DataGrid
                Try
                    Grid.DataSource = objInvoices.GetInvoiceDataTable(True, "", 0, "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                Grid.DataBind()
                Grid.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                ' Margins are left, right, top and bottom in points, so the bottom margin is zero.
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                ' The writer has to be attached to the output stream before Open, and Close
                ' completes the PDF before Response.End stops the request.
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV text in memory from the id-less field list. Column names are written as they
    ''' are, each value passes through CsvField, every field including the last is followed by a
    ''' comma, and each line ends with CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' A local table, so the export does not overwrite the page's shared dt field.
        Dim dt As New DataTable
        Dim sb As New System.Text.StringBuilder

        Try
            dt = objInvoices.GetInvoiceDataTable(True, "", 0, "", #1/1/1900#, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, Nothing, Nothing, Nothing, Nothing, "", "", "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        sb.Append(vbCr & vbLf)
        For j As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                sb.Append(CsvField(dt.Rows(j)(k).ToString()) + ","c)
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Quotes a value only when it contains a comma, a double quote, a CR or an LF, and doubles any
    ''' quotes inside it. Example: say "hi", ok becomes "say ""hi"", ok", while Acme Ltd stays as it
    ''' is.
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

#End Region

    Protected Sub Grd_SelectedIndexChanging1(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs)
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub btnGenrate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenrate.Click
        Response.Redirect("InvoiceAdd.aspx")
    End Sub

    ''' <summary>
    ''' Looks up the receivable record by the invoice id and account id, both passed as strings, and
    ''' returns its ReceiveAmount.
    ''' </summary>
    Public Function GetReciveAmount(ByVal gudInvoiveId As Guid, ByVal gudAccountId As Guid) As Decimal

        Dim objInvoiceReceivable As New TTS.InvoiceReceivable
        objInvoiceReceivable = objInvoiceReceivables.GetInvoiceReceivable(gudInvoiveId.ToString, gudAccountId.ToString)
        Return objInvoiceReceivable.ReceiveAmount
    End Function

    ''' <summary>
    ''' Finds the clicked row through the LinkButton's NamingContainer and reads the invoice id from
    ''' Grd.DataKeys at that row's index. It then writes the same fixed status id and timestamp to
    ''' the invoice, its invoice expenses and its invoice timesheets, saving each record on its own,
    ''' in that order.
    ''' </summary>
    Protected Sub lbtnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim lbtn As LinkButton = DirectCast(sender, LinkButton)
        Dim gvrDelete As GridViewRow = DirectCast(lbtn.NamingContainer, GridViewRow)

        Dim objDeletedInvoice As New TTS.Invoice
        Dim objInvoicesDelete As New Invoices

        Dim arrInvoiceExpenses As New ArrayList
        Dim objInvoiceExpenses As New InvoiceExpenses

        Dim arrInvoiceTimesheets As New ArrayList
        Dim objInvoiceTimesheets As New InvoiceTimesheets

        Try

            'Change Invoices Status  
            objDeletedInvoice = objInvoicesDelete.GetById(Grd.DataKeys(gvrDelete.RowIndex).Value.ToString)
            ' A fixed status id, applied unchanged to the invoice and, below, to each related
            ' expense and timesheet.
            objDeletedInvoice.StatusId = Guid.Parse("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            ' The change date is the server's Now converted into the employee's time zone, found
            ' by its TimeZoneValue id. An id the system does not know throws, and the Catch below
            ' sends the user to the error page.
            objDeletedInvoice.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objInvoicesDelete.Save(objDeletedInvoice, False, True)

            'For Change status of invioce Expeses
            arrInvoiceExpenses = objInvoiceExpenses.GetInvoiceExpenses(True, "", Grd.DataKeys(gvrDelete.RowIndex).Value.ToString, "", "", "", "", Nothing, "", "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "")
            ' Each expense record found for this invoice id and account is saved one at a time.
            For Each objExpense As TTS.InvoiceExpense In arrInvoiceExpenses
                objExpense.StatusId = Guid.Parse("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                objExpense.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objInvoiceExpenses.Save(objExpense, False, True)
            Next

            'For Change status of invioce TimeSheets
            arrInvoiceTimesheets = objInvoiceTimesheets.GetInvoiceTimesheets(True, "", Grd.DataKeys(gvrDelete.RowIndex).Value.ToString, "", "", "", Nothing, Nothing, Nothing, Nothing, "", "", Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", #1/1/1900#, "", "", "", "", "", "", "", "")
            ' Each timesheet record found for this invoice id and account is saved one at a time.
            For Each objTimesheet As TTS.InvoiceTimesheet In arrInvoiceTimesheets
                objTimesheet.StatusId = Guid.Parse("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                objTimesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objInvoiceTimesheets.Save(objTimesheet, False, True)
            Next

        Catch ex As Exception
            ' The exception is stored in the session under "ses_objException" before redirecting
            ' to the error page.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Rebinds the full list with no sort, so the changed status shows after the postback.
        DataGrid()
    End Sub
End Class
