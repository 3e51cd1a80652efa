' Shows the approval records for the signed-in employee's account in a paged, sortable grid with a
' text search, and exports the same list to Word, Excel, PDF or CSV. Each grid and export handler
' fetches a fresh table from TTS.Approvals.GetApprovalDataTable, passing the account id from the
' session employee. Grid binds use strField, which includes ApprovalId, while exports use
' strFieldWithoutId. The sort column and direction persist across postbacks in ViewState under
' "sortExpr" and "sortExprType", which the parameterless BindGrid reads. The session must hold
' ses_object_type and ses_objEmployee before any handler runs.
Imports System.Data
Imports System.Text
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.UI

Imports LumenWorks.Framework.IO.Csv
Imports TTS
Imports System.Data.SqlClient

Imports System.Web.Configuration
Imports System.Web.Security.AntiXss
Imports System.IO
Imports System.Web.UI.WebControls

Imports System.Drawing
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.Web.UI.HtmlTextWriter
Imports System.Threading.Thread

Public Class Approval
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced on every load by the preferences stored for the employee's account; only its page
    ''' size is used here.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess

    Dim objApproval As New TTS.Approval
    Dim objApprovals As New TTS.Approvals

    Private bSetStatusEnabeDisable As Boolean = True

    ''' <summary>
    ''' Holds the table most recently fetched in this request; DataGrid and both BindGrid overloads
    ''' overwrite it.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' The third entry is an SQL expression that turns an IsTimeOff value of 1 into 'Yes' and any
    ''' other value into 'No', keeping the column name so the grid and the search filter see text.
    ''' </summary>
    Dim strField() As String = {"tblApproval.ApprovalId", "tblApproval.Name", "IIF ( tblApproval.IsTimeOff = 1, 'Yes', 'No' ) AS IsTimeOff"}
    ''' <summary>
    ''' Same columns without the key, so exported files carry only Name and the Yes/No flag.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblApproval.Name", "IIF ( tblApproval.IsTimeOff = 1, 'Yes', 'No' ) AS IsTimeOff"}

#Region "Event Handeling"

    ''' <summary>
    ''' Each request checks the session, builds the header tags, registers the table script and
    ''' reloads preferences; only the first request sets the page size, navigation and menu and
    ''' binds the grid.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With no session object type the user is sent to the login page and the request stops
        ' there.
        If ((Session("ses_object_type") Is Nothing) = True) Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        LoadTag()

        ' Registered on every request, including postbacks, so the responsive table setup runs
        ' again after each re-render.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)


        If Not IsPostBack Then

            Grd.PageSize = GeneralPreferences.PageSize().Size

            Dim tagNavigation As NavigationTag = CType(Me.Page.FindControl("tagNavigation"), System.Web.UI.UserControl)
            With tagNavigation
                .AddLink("Approval", "Approval.aspx")
            End With

            Dim tagMenu As MenuTag = CType(Me.Page.FindControl("tagMenu"), System.Web.UI.UserControl)
            With tagMenu
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Timesheet Setup"
                .strMenuSub = "Approval"
            End With

            DataGrid()
        End If
    End Sub

#End Region

#Region "User Define"

    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Me.Page.FindControl("tagStartTags"), System.Web.UI.UserControl)
        tagStartTags.SetFilePrivileges()


        Dim tagHeader As HeaderTag = CType(Me.Page.FindControl("tagHeader"), System.Web.UI.UserControl)
        tagHeader.strHeader = "Approval"

        Dim tagFormC As FormTagC = CType(Me.Page.FindControl("tagFormC"), System.Web.UI.UserControl)
        tagFormC.strHeader = "Approval"

    End Sub

    ''' <summary>
    ''' Binds the unsorted list on first load and shows a message when there are no rows.
    ''' </summary>
    Private Sub DataGrid()
        Try

            dt = objApprovals.GetApprovalDataTable(True, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, Nothing)
        Catch ex As Exception

            ' The exception is kept in the session for the error page, and Redirect with one
            ' argument ends the request, so the binding below is not reached after a failed fetch.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

        Grd.DataSource = dt
        Grd.DataBind()


        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Approval found)"
        Else
            lblNoRecordMessage.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Paging rebinds through the parameterless BindGrid, so the stored sort is kept but any search
    ''' filter is dropped and the search box is cleared to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the column already sorted flips its direction, and a new column starts ascending;
    ''' for example Name gives " ASC", Name again gives " DESC", then IsTimeOff gives " ASC".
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
            ' The leading space in " ASC" and " DESC" is needed because the value is appended
            ' directly to the column name when the sort is built.
            ViewState("sortExprType") = " ASC"
        End If
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub


    ''' <summary>
    ''' Returns the full list, sorted by the stored column and direction when one exists, otherwise
    ''' in the table's default order.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try

            dt = objApprovals.GetApprovalDataTable(True, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, Nothing)
        Catch ex As Exception

            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try


        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            ' For example "Name" plus " DESC" gives the sort "Name DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If

        Return dv
    End Function

    ''' <summary>
    ''' Returns the full list narrowed to rows whose Name or Yes/No time-off text contains the
    ''' search text; the view's sort is cleared, so results ignore any stored sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Dim str As String = strSearch

        Try
            dt = objApprovals.GetApprovalDataTable(True, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        Dim rgx As New Regex("[^0-9]")
        str = rgx.Replace(str, "")
        Dim val As Integer

        Int32.TryParse(str, val)

        ' Doubling single quotes keeps the text inside the filter's string literal, e.g. O'Neil
        ' becomes 'O''Neil'.
        ' Wildcard and bracket characters are wrapped in brackets so they are matched as plain text.
        Dim strFilter As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        ' Matching is on any substring of either column; for example searching "yes" lists every
        ' time-off approval plus any approval whose name contains "yes".
        dv.RowFilter = "Name LIKE '%" & strFilter & "%' Or IsTimeOff LIKE '%" & strFilter & "%'"

        Return dv
    End Function

    ''' <summary>
    ''' An empty search box restores the full list with the stored sort.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
    End Sub

    Private Sub btnback_Click(sender As Object, e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Renders every row, not just the current page, into a new DataGrid as HTML and sends that
    ''' HTML as a .doc download.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim httpResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        httpResponse.Clear()
        httpResponse.Charset = ""
        httpResponse.ContentType = "application/vnd.ms-word "
        httpResponse.AddHeader( _
                         "content-disposition", _
                         "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dg As New System.Web.UI.WebControls.DataGrid()
                Try
                    dg.DataSource = objApprovals.GetApprovalDataTable(True, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, Nothing)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    httpResponse.Redirect("ErrorPage.aspx")


                End Try
                dg.DataBind()

                dg.RenderControl(hw)
                httpResponse.Write(sw.ToString())
                ' Ending the response stops the page's own markup from being appended to the file.
                httpResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, sent with an Excel content type and a .xls file
    ''' name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim httpResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        httpResponse.Clear()
        httpResponse.Charset = ""
        httpResponse.ContentType = "application/vnd.ms-excel"
        httpResponse.AddHeader( _
                         "Content-Disposition", _
                         "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim dg As New System.Web.UI.WebControls.DataGrid()
                Try
                    dg.DataSource = objApprovals.GetApprovalDataTable(True, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    httpResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()

                dg.RenderControl(hw)
                httpResponse.Write(sw.ToString())
                httpResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the full list as HTML, then parses it with iTextSharp's HTMLWorker into an A4 PDF
    ''' with 10-point left, right and top margins and no bottom margin.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim httpResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        httpResponse.Clear()
        httpResponse.Charset = ""
        httpResponse.ContentType = "application/pdf"
        httpResponse.AddHeader( _
                         "content-disposition", _
                         "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dg As New System.Web.UI.WebControls.DataGrid()
                Try
                    dg.DataSource = objApprovals.GetApprovalDataTable(True, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    httpResponse.Redirect("ErrorPage.aspx")


                End Try

                dg.DataBind()

                dg.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())

                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer is attached to the response stream before the document opens, so
                ' parsed content streams straight to the browser.
                PdfWriter.GetInstance(pdfDoc, httpResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                httpResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a CSV by hand: a header line of column names, then one line per row, each value
    ''' followed by a comma and each line ended by CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' This local table shadows the page-level dt, so the export leaves the grid's table
        ' untouched.
        Dim dt As New DataTable

        Try
            dt = objApprovals.GetApprovalDataTable(True, "", False, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


        Dim sb As New StringBuilder()

        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        'append new line 
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append(CsvField(dt.Rows(i)(k).ToString()) + ","c)
            Next
            'append new line 
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()

    End Sub

    ''' <summary>
    ''' Quotes a value only when it contains a comma, double quote, CR or LF, doubling inner quotes;
    ''' for example a,b becomes "a,b" and say "hi" becomes "say ""hi""".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' Opening the detail page without an id starts a new approval.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As System.EventArgs) Handles btnAdd.Click
        Response.Redirect("ApprovalDetial.aspx")
    End Sub

    Private Sub Grd_SelectedIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' Selecting a row opens the detail page with that row's grid data key in the ApprovalId
        ' query parameter.
        Response.Redirect("ApprovalDetial.aspx?ApprovalId=" + Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
    End Sub


#End Region

End Class
