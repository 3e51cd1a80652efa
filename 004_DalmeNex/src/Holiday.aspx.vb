' Code-behind for a page that lists, searches, sorts, adds, edits, removes and exports the
' holidays of one holiday type, chosen by the HolidayTypeId query string. Page_Load first checks
' the session, the query string and that the type belongs to the signed-in employee's account. It
' then sets the header controls and, on first load, binds the grid. Grid events and buttons
' rebuild the grid from GetHolidayDataTable on every postback, because the table is not kept
' between requests. Selected-row state lives in ViewState("IDExpr"), which GetValuse reads to
' decide whether a save updates an existing holiday, and ViewState sort keys carry the sort order
' across postbacks.
Imports TTS
Imports System.IO
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.Text
Public Class HoliDay
    Inherits System.Web.UI.Page
    Dim objHoliday As New TTS.Holiday
    Dim objHolidays As New Holidays
    Dim objHolidayType As New HolidayType
    Dim objHolidayTypes As New HolidayTypes
    Dim dt As New Data.DataTable
    Dim strHolidayTypeId As String = ""
    ''' <summary>
    ''' Column list handed to GetHolidayDataTable for the grid and search. Year is the year part of
    ''' HolidayDate as text, and HolidayDate is formatted with SQL Server style 107 ("Mon dd, yyyy",
    ''' 12 characters), so search matches these display strings rather than dates. HoliDayId is the
    ''' only difference from strFieldWithoutId.
    ''' </summary>
    Private strField() As String = {"HoliDayId", "DateName(YYYY,HolidayDate) as Year", "Description", " LEFT(CONVERT(VARCHAR,HolidayDate, 107), 12) as HolidayDate"} 'declare for pdf only
    ''' <summary>
    ''' Same columns without the id, used by the Word, Excel, PDF and CSV exports so the key never
    ''' appears in exported files.
    ''' </summary>
    Private strFieldWithoutId() As String = {"DateName(YYYY,HolidayDate) as Year", "Description", " LEFT(CONVERT(VARCHAR,HolidayDate, 107), 12) as HolidayDate"} 'declare for pdf only
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object the user is sent to the login page before any data is read.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Every handler filters by this id, so a request without it is stopped here.
        strHolidayTypeId = Request.QueryString("HolidayTypeId")
        If String.IsNullOrEmpty(strHolidayTypeId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        Try
            objHolidayType = objHolidayTypes.GetById(strHolidayTypeId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The holiday type must belong to the same account as the employee in session; otherwise
        ' the page ends with a plain message before anything is bound.
        If objHolidayType.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' LoadTag runs on every request, not just the first, so the headers carry the holiday type
        ' name on postbacks as well.
        LoadTag()
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        If Not IsPostBack Then
            With CType(Me.Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("HoliDay Type", "Holidaytype.aspx")
                ' The breadcrumb links back to this page with the same HolidayTypeId, so following
                ' it passes the checks above again.
                .AddLink(objHolidayType.Name & " - HoliDay", "HoliDay.aspx?HolidaytypeId=" & strHolidayTypeId)
            End With
            Dim tagTopNav As MenuTag = CType(Me.Page.FindControl("tagMenu"), MenuTag)
            tagTopNav.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagTopNav.strMenuItem = "Timesheet Setup"
            tagTopNav.strMenuSub = "Holiday Type"
            DataGrid()
        End If
        ' Load runs before the click handlers, so the "already exists" label is hidden on each
        ' request and only a save or update handler in the same request can show it again.
        labDataExits.Visible = False
    End Sub
    Private Sub LoadTag()
        With CType(Me.Page.FindControl("tagStartTags"), StartTags)
            ' set variable tag here
            .SetFilePrivileges()
        End With
        With CType(Me.Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = objHolidayType.Name & " - Holidays"
        End With
        With CType(Me.Page.FindControl("tagFormA"), FormTagA)
            .strHeader = objHolidayType.Name & " - Holiday"
        End With
        With CType(Me.Page.FindControl("tagFormC"), FormTagC)
            .strHeader = objHolidayType.Name & " - Holidays"
        End With
    End Sub
    ''' <summary>
    ''' Rebinds Grd with every holiday of this type and account, unsorted and unfiltered, ignoring
    ''' any ViewState sort, and shows the no-record label when the table has zero rows.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objHolidays.GetHolidayDataTable(True, "", #1/1/1900#, "", strHolidayTypeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt

        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = (True)
            lblNoRecordMessage.Text = "<br/>(No Holiday found)"
        Else
            lblNoRecordMessage.Visible = (False)
        End If
    End Sub
    'This prosedure is to provide the paging function
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        ' BindGrid() keeps the stored sort but drops any search filter, so the search box is
        ' cleared to match what the grid now shows.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        'set new Expr selected
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Loads one holiday into the edit fields and switches the buttons to edit mode: save and
    ''' save-more are hidden, delete and update are shown.
    ''' </summary>
    Private Sub SetValue(ByVal nID As String)
        'get from database what specify by ID
        Try
            objHoliday = objHolidays.GetById(nID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        'set textbox and list box content from database
        txtDate.Text = objHoliday.HolidayDate
        txtDescription.Text = objHoliday.Description

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' JavaScriptStringEncode keeps quotes or line breaks in the description from ending the
        ' script string inside the confirm dialog.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Holiday named " & HttpUtility.JavaScriptStringEncode(objHoliday.Description) & " ?')"
    End Sub
    ''' <summary>
    ''' Returns the form to add mode. Clearing ViewState("IDExpr") matters because GetValuse only
    ''' sets HolidayId when that key is present.
    ''' </summary>
    Private Sub ClearValue()
        txtDate.Text = ""
        txtDescription.Text = ""


        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Copies each holiday dated within the current calendar year to the same date one year later,
    ''' for this type and account, then rebinds the grid.
    ''' </summary>
    Protected Sub btnCopyHoliday_Click(sender As Object, e As EventArgs) Handles btnCopyHoliday.Click

        Dim arrHoliDay As New ArrayList
        Dim objNewHoliday As TTS.Holiday
        'get holidays nextYear
        Dim strStartDate As String = "1/1/" & Now.Year
        Dim strStopDate As String = "12/31/" & Now.Year
        arrHoliDay = objHolidays.GetHoliDay(CDate(strStartDate), CDate(strStopDate), Session("ses_objEmployee").AccountId.ToString, strHolidayTypeId)
        ' The loop variable is the page-level objHoliday field, so after the loop it holds the
        ' last source holiday rather than a freshly loaded one.
        For Each objHoliday In arrHoliDay
            objNewHoliday = New TTS.Holiday
            objNewHoliday.AccountId = objHoliday.AccountId
            objNewHoliday.Description = objHoliday.Description
            ' AddYears(1) on 29 February returns 28 February of the next year, so a leap-day
            ' holiday moves to 28 February.
            objNewHoliday.HolidayDate = objHoliday.HolidayDate.AddYears(1)
            objNewHoliday.HolidayTypeId = objHoliday.HolidayTypeId
            'check if holiday is  present or not
            If objHolidays.IsHoliDayPersent(objNewHoliday.HolidayDate, objNewHoliday.AccountId.ToString, objNewHoliday.HolidayTypeId.ToString) Then
                Try
                    objHolidays.Save(objNewHoliday, False, True)
                Catch objException As TTS.TSException
                    Session("ses_objException") = objException
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        Next
        ClearValue()
        txtSearch.Text = ""
        upAddIn.Visible = False
        DataGrid()
    End Sub
    ''' <summary>
    ''' Clicking the column already sorted flips between " DESC" and " ASC"; clicking a different
    ''' column always starts at " DESC". For example, Description, Description, Year gives
    ''' "Description DESC", then "Description ASC", then "Year DESC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles Grd.Sorting
        If ViewState("sortExpr") = e.SortExpression Then
            If Not (ViewState("sortExprType") Is Nothing) Then
                ' The leading space in the stored value lets BindGrid concatenate column and
                ' direction straight into a DataView sort string.
                If (ViewState("sortExprType") = " DESC") Then
                    ViewState("sortExprType") = (" ASC")
                ElseIf (ViewState("sortExprType") = " ASC") Then
                    ViewState("sortExprType") = (" DESC")
                End If
            End If
        Else
            ViewState("sortExprType") = (" DESC")
        End If
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Reloads the table and applies the stored sort if there is one, otherwise returns the table's
    ''' default view in query order.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvview As New DataView
        Try
            dt = objHolidays.GetHolidayDataTable(True, "", #1/1/1900#, "", strHolidayTypeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If (ViewState("sortExpr") IsNot Nothing) Then
            dvview = New DataView
            dvview.Table = dt
            dvview.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dvview = dt.DefaultView
        End If
        Return dvview

    End Function
    ''' <summary>
    ''' Reloads the table and filters it in memory with a DataView RowFilter. The stored sort is
    ''' cleared, so search results appear in query order.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvview As New DataView
        Try
            dt = objHolidays.GetHolidayDataTable(True, "", #1/1/1900#, "", strHolidayTypeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dvview = New DataView
        dvview.Table = dt
        dvview.Sort = String.Empty
        ' Escapes the text for a RowFilter LIKE pattern: single quotes are doubled to stay inside
        ' the string literal, and [, * and % are bracketed so they match literally. For example,
        ' 50%'s becomes 50[%]''s.
        Dim strSafeSearch As String = strSearch.Replace("'", "''").Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]")
        ' The pattern is wrapped in % on both sides, so any part of the formatted date, the
        ' description or the year text matches.
        dvview.RowFilter = "HolidayDate LIKE '%" + strSafeSearch + "%' Or Description  LIKE '%" + strSafeSearch + "%' Or Year  LIKE '%" + strSafeSearch + "%'"
        Return dvview
    End Function
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty search box restores the sorted, unfiltered list instead of applying an empty
        ' filter.
        If (strSearch.Length > 0) Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' The holiday is not deleted here. Its status is set by GUID through
                ' SetStatusGUID, and the grid is then rebuilt by DataGrid.
                objHoliday = objHolidays.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If

    End Sub
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click

        ' Saving goes ahead only when IsHoliDayPersent returns True for the entered date; a False
        ' result shows the "already exists" label and leaves the form unchanged. CDate throws if
        ' the date box does not hold a parseable date.
        If Not objHolidays.IsHoliDayPersent(CDate(txtDate.Text), Session("ses_objEmployee").AccountId.ToString, strHolidayTypeId) Then
            labDataExits.Visible = True
        Else
            GetValuse()
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Same check and save as imgSave_Click, but upAddIn stays visible and the form is cleared, so
    ''' several holidays can be entered one after another.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        If Not objHolidays.IsHoliDayPersent(CDate(txtDate.Text), Session("ses_objEmployee").AccountId.ToString, strHolidayTypeId) Then
            labDataExits.Visible = True
        Else
            GetValuse()
            SaveValues()
            ClearValue()
            DataGrid()
        End If

    End Sub
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objHoliday = objHolidays.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' If the date is unchanged, the record is saved without the existence check, so
            ' editing only the description of a holiday does not collide with its own date. A
            ' changed date goes through the same IsHoliDayPersent test as a new holiday.
            If objHoliday.HolidayDate = CDate(txtDate.Text) Then
                GetValuse(True)
                SaveValues()
                ClearValue()
                upAddIn.Visible = False
                DataGrid()
                Grd.Focus()
            Else
                If objHolidays.IsHoliDayPersent(CDate(txtDate.Text), Session("ses_objEmployee").AccountId.ToString, strHolidayTypeId) Then
                    GetValuse(True)
                    SaveValues()
                    ClearValue()
                    upAddIn.Visible = False
                    DataGrid()
                    Grd.Focus()
                Else
                    labDataExits.Visible = True
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Copies the form into objHoliday. The account and type always come from the session and the
    ''' query string, not from the loaded record, so a save cannot move a holiday to another type or
    ''' account.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Not ViewState("IDExpr") Is Nothing Then
            objHoliday.HolidayId = New Guid(ViewState("IDExpr").ToString)
        End If

        ' The date text is assigned to the property through late-bound implicit conversion, so an
        ' unparseable entry fails here.
        objHoliday.HolidayDate = txtDate.Text.ToString
        objHoliday.Description = txtDescription.Text.ToString
        objHoliday.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objHoliday.HolidayTypeId = New Guid(strHolidayTypeId)
    End Sub
    Private Sub SaveValues()
        Try
            ' Only TSException is caught and sent to the error page; any other exception from Save
            ' propagates out of the handler.
            objHolidays.Save(objHoliday, False, True)
        Catch objException As TTS.TSException
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Holidaytype.aspx")
    End Sub
    ''' <summary>
    ''' The export buttons clear the response, render a plain DataGrid of the id-free columns to
    ''' HTML and send it as a download. The Word and Excel files are that HTML under an Office
    ''' content type, and Response.End stops the page so none of its own markup follows.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using htw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objHolidays.GetHolidayDataTable(True, "", #1/1/1900#, "", strHolidayTypeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(htw)
                objResponse.Write(sw.ToString())
                objResponse.[End]()
            End Using
        End Using
    End Sub
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        'export to excel
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using htw As New HtmlTextWriter(sw)

                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objHolidays.GetHolidayDataTable(True, "", #1/1/1900#, "", strHolidayTypeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(htw)
                objResponse.Write(sw.ToString())
                objResponse.[End]()
            End Using
        End Using
    End Sub
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        'export to pdf
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using htw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objHolidays.GetHolidayDataTable(True, "", #1/1/1900#, "", strHolidayTypeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(htw)
                Dim sr As New StringReader(sw.ToString())
                ' A4 page with 10-point left, right and top margins and no bottom margin. The grid
                ' HTML is parsed by HTMLWorker into this document.
                Dim pdoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdoc)
                ' The writer must be attached to the output stream before Open, and Close must
                ' come before Flush so the finished PDF is written out before the response ends.
                PdfWriter.GetInstance(pdoc, objResponse.OutputStream)
                pdoc.Open()
                htmlparser.Parse(sr)
                pdoc.Close()
                objResponse.Flush()
                objResponse.[End]()
            End Using
        End Using
    End Sub
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' This local table shadows the page-level dt, so the grid's table is not replaced by the
        ' export.
        Dim dt As New Data.DataTable()
        Try
            dt = objHolidays.GetHolidayDataTable(True, "", #1/1/1900#, "", strHolidayTypeId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Dim sb As New StringBuilder()

        ' Header names are written unquoted, each followed by a comma, so every line ends with a
        ' trailing separator.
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
        ' With Buffer on, the whole CSV is written and flushed before End, which stops the page
        ' from appending its own output.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub
End Class
