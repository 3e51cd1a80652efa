' Shows the change history of one time-off record, and exports it. Page_Load first checks that a
' session exists. It then reads TimeOffId from the query string, loads that time-off, and stops
' the response if its account differs from the signed-in employee's account. After that it fills
' the header tags and, on first load only, binds the grid. Paging, sorting and searching each
' query TTS.TimeOffAudits again and wrap the result in a DataView, with the sort column and
' direction kept in ViewState between postbacks. The Word, Excel, PDF and CSV buttons query again
' with the id column left out and write a file download in place of the page.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS
Imports System.IO

Public Class TimeOffAudit
    Inherits System.Web.UI.Page
#Region "DECLARE VARIABLE"
    Private objTimeOffAudit As New TTS.TimeOffAudit
    ''' <summary>
    ''' Data-access object used by every audit query on this page.
    ''' </summary>
    Private objTimeOffAudits As New TTS.TimeOffAudits

    ''' <summary>
    ''' Replaced in Page_Load by the record fetched with GetById; LoadTag reads its dates and
    ''' employee name.
    ''' </summary>
    Private objTimeOff As New TTS.EmployeeTimeOff
    Private objTimeOffs As New TTS.EmployeeTimeOffs

    ''' <summary>
    ''' Holds the latest query result; every bind method overwrites it.
    ''' </summary>
    Dim dt As New DataTable

    'variable to store the parameters in the database
    Dim strTimeOffId As String


    'variable to store the parameters in the database
    Dim strField() As String = {"tblTimeOffAudit.TimeOffAuditId", " LEFT(CONVERT(VARCHAR,tblTimeOffAudit.UpdateDate, 107), 12) as UpdateDate", "tblTimeOffAudit.FieldName",
                                               "tblTimeOffAudit.OldValue", "tblTimeOffAudit.NewValue", "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}

    ''' <summary>
    ''' Same columns as strField minus TimeOffAuditId, for the exports. UpdateDate comes back as
    ''' text in SQL Server style 107, for example "Jan 05, 2020", so sorting and searching on it
    ''' work on that string.
    ''' </summary>
    Dim strFieldWithoutId() As String = {" LEFT(CONVERT(VARCHAR,tblTimeOffAudit.UpdateDate, 107), 12) as UpdateDate", "tblTimeOffAudit.FieldName",
                                        "tblTimeOffAudit.OldValue", "tblTimeOffAudit.NewValue", "(tblEmployee.FirstName + ' ' + ISNULL(tblEmployee.MiddleInitial, '')+ ' ' + tblEmployee.LastName) as NameUpdateBy"}

    'variable to store the parameters in the database
    Dim strJoin() As String = {" LEFT OUTER JOIN tblEmployee on tblTimeOffAudit.UpdateById = tblEmployee.EmployeeId"}

    Dim dtDetail As New DataTable
#End Region

#Region "SUBROUTINE"
    ''' <summary>
    ''' The session and ownership checks run on every request, postbacks included, because they sit
    ''' outside the IsPostBack test.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'checking the session of the user
        'redirects to login page if session timeout
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        'retrieving of values from query string
        strTimeOffId = Request.QueryString("TimeOffId")

        ' In VB a String compared to Nothing is also equal when empty, so both a missing and a
        ' blank TimeOffId are refused here.
        If strTimeOffId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        objTimeOff = objTimeOffs.GetById(strTimeOffId)
        ' The session account id is parsed into a Guid and compared with the record's owner
        ' account; on a mismatch Response.End stops the request before any data is shown.
        If objTimeOff.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Called on every request so the header text is set on postbacks as well as on the first
        ' load.
        LoadTag()

        ' Registered on each request so the responsive-table script runs again after every
        ' postback.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Breadcrumb links, menu selection and the first grid bind happen once; later postbacks
        ' rebind through the grid and button handlers.
        If Not IsPostBack Then
            With CType(Me.Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("My TimeOff", "EmployeeTimeOffEntry.aspx")
                .AddLink("TimeOff Audit", "TimeOffAudit.aspx?TimeOffId=" & strTimeOffId)
            End With

            With CType(Me.Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                .strMenuItem = "My TimeOff"
            End With
            DataGrid()
        End If

    End Sub

    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Me.Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()

        Dim hDTag As HeaderTag = CType(Me.Page.FindControl("tagHeader"), HeaderTag)
        hDTag.strHeader = objTimeOff.StartDate & " - " & objTimeOff.EndDate & " of " & objTimeOff.Employee.FullName

        Dim frmCTag As FormTagC = CType(Me.Page.FindControl("tagFormC"), FormTagC)
        frmCTag.strHeader = objTimeOff.StartDate & " - " & objTimeOff.EndDate & " of " & objTimeOff.Employee.FullName
    End Sub

    Private Sub DataGrid()
        Try
            ' Results are limited by strTimeOffId and the session account id; the remaining
            ' arguments are blanks and a 1/1/1900 date.
            dt = objTimeOffAudits.GetTimeOffAuditDataTable("", strTimeOffId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)


        Catch ex As Exception
            ' The exception is kept in session for ErrorPage.aspx; Redirect with one argument ends
            ' the request, so the grid binding below does not run.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result shows the no-record label under the empty grid.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No TimeOff Audit found)"
        End If
    End Sub


    ''' <summary>
    ''' Rebinding through BindGrid() keeps any ViewState sort, but clearing txtSearch means the new
    ''' page shows unfiltered rows.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub

    'Sorting event
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column flips the direction, and a new column starts ascending.
        ' Example: FieldName clicked once gives "FieldName ASC", clicked again gives "FieldName
        ' DESC". The stored direction carries its leading space so it can be appended directly.
        If ViewState("sortExpr") = e.SortExpression Then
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
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Unfiltered view, sorted by the ViewState column when one has been chosen.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try

            dt = objTimeOffAudits.GetTimeOffAuditDataTable("", strTimeOffId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            ' UpdateDate is text, so sorting on it orders by month name first; "Apr 02, 2021"
            ' comes before "Jan 05, 2020".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function
    ''' <summary>
    ''' Search overload: it sets no sort, so a search result ignores any column sort chosen earlier.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As DataView

        Try
            dt = objTimeOffAudits.GetTimeOffAuditDataTable("", strTimeOffId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)


        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


        dv = New DataView
        dv.Table = dt
        dv.Sort = System.String.Empty
        'Extracting out numbers only
        Dim strNumber As String = strSearch
        Dim digitsOnly As System.Text.RegularExpressions.Regex
        digitsOnly = New System.Text.RegularExpressions.Regex("[^0-9]")
        strNumber = digitsOnly.Replace(strNumber, "")
        Dim num As Integer
        Int32.TryParse(strNumber, num)
        'this is for filtering and as well as searching
        Dim strFilter As String = EscapeLikeValue(strSearch)
        ' A row is kept if any of the five text columns contains the search text. Example:
        ' searching "Reason" gives "UpdateDate LIKE '%Reason%' Or FieldName LIKE '%Reason%' ..."
        ' and so on for each column.
        dv.RowFilter = "UpdateDate LIKE '%" & strFilter & "%'" & " Or FieldName LIKE '%" &
                      strFilter & "%'" & " Or OldValue LIKE '%" & strFilter & "%'" &
                      " Or NewValue LIKE '%" & strFilter & "%'" & " Or NameUpdateBy LIKE '%" & strFilter & "%'"

        Return dv
    End Function

    ''' <summary>
    ''' Escapes text for a DataView LIKE pattern. [, ], * and % are wrapped in brackets so they
    ''' match literally, and a single quote is doubled so it cannot close the string. Example: "50%
    ''' o'clock" becomes "50[%] o''clock".
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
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

    'searching
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
    End Sub


    ''' <summary>
    ''' Renders the audit rows as an HTML table through a DataGrid and sends it with a Word content
    ''' type, so the .doc download contains HTML.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""

        'setting the content type
        response.ContentType = "application/vnd.ms-word "

        ' The attachment header makes the browser save the response as a file instead of
        ' displaying it.
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                Try
                    dg.DataSource = objTimeOffAudits.GetTimeOffAuditDataTable("", strTimeOffId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                ' Rendering into the StringWriter produces the HTML markup that is then written as
                ' the whole response body.
                dg.RenderControl(hw)

                response.Write(sw.ToString())
                ' Ends the response so the page's own markup is not appended after the table.
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML-table approach as the Word export, sent with an Excel content type.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""

        'setting the content type
        response.ContentType = "application/vnd.ms-excel"

        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                Try
                    dg.DataSource = objTimeOffAudits.GetTimeOffAuditDataTable("", strTimeOffId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)

                response.Write(sw.ToString())
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML table, then iTextSharp's HTMLWorker parses it into an A4 PDF written
    ''' straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""

        'setting the content type
        response.ContentType = "application/pdf"

        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                Try
                    dg.DataSource = objTimeOffAudits.GetTimeOffAuditDataTable("", strTimeOffId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)


                Dim stringRead As New StringReader(sw.ToString())
                ' Margins are left, right, top and bottom: 10 points on three sides and none at
                ' the bottom.
                Dim doc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(doc)

                ' The writer must be attached to the document before Open so the parsed content
                ' goes to the output stream.
                iTextSharp.text.pdf.PdfWriter.GetInstance(doc, response.OutputStream)

                doc.Open()
                htmlparser.Parse(stringRead)
                ' Close finishes the PDF in the output stream before the response ends.
                doc.Close()

                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV by hand from the DataTable, with one line per row and columns in query order.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "


        Dim dt As New DataTable
        Try
            dt = objTimeOffAudits.GetTimeOffAuditDataTable("", strTimeOffId, #1/1/1900#, "", "", "", "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim strCSVHeader As New System.Text.StringBuilder
        ' Column names are written without quoting, and every field, the last one included, is
        ' followed by a comma.
        For i = 0 To dt.Columns.Count - 1
            strCSVHeader.Append(dt.Columns(i).ColumnName + ",")
        Next
        ' Rows end with CR LF.
        strCSVHeader.Append(vbCr & vbLf)

        For i = 0 To dt.Rows.Count - 1
            'Loop through columns.
            For x = 0 To dt.Columns.Count - 1
                ' Each value goes through CsvValue so commas, quotes and line breaks inside a
                ' value do not split the field.
                strCSVHeader.Append(CsvValue(dt.Rows(i).Item(x).ToString) + ",")
            Next
            strCSVHeader.Append(vbCr & vbLf)
        Next
        Response.Output.Write(strCSVHeader.ToString())

        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Wraps a CSV value in double quotes, doubling inner quotes, when it holds a comma, quote or
    ''' line break.
    ''' </summary>
    Private Function CsvValue(ByVal value As String) As String
        ' Example: Smith, J becomes "Smith, J", and say "hi" becomes "say ""hi""". Values with
        ' none of these characters are returned unchanged.
        If value.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

    ''' <summary>
    ''' Goes to the same page as the My TimeOff breadcrumb link.
    ''' </summary>
    Protected Sub btnback_Click(sender As Object, e As EventArgs)
        Response.Redirect("EmployeeTimeOffEntry.aspx")
    End Sub

#End Region
End Class
