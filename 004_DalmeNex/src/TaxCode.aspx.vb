' Lists, searches, sorts, edits and exports the tax codes of the signed-in employee's account.
' Page_Load checks the session, sets up the page's user-control tags and loads preferences; on the
' first request it also fills the grid, status list and tax zone list. Selecting a row loads the
' record into the form and stores its key in ViewState("IDExpr"), and that key is what moves the
' form into update or delete mode. Every save path runs GetValuse, then SaveValues, then
' ClearValue, then rebinds the grid. The grid's sort state lives in ViewState, and each rebind or
' export fetches the full table again.
Imports System.IO
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web


Imports iTextSharp.text
Imports System.Text.RegularExpressions
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Class TaxCode
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Overwritten on every request by the GetById call in Page_Load, so the instance created here
    ''' is never read.
    ''' </summary>
    Private GeneralPreferences As New TTS.GeneralPreferences
    Private GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Holds the record being edited only for the current request, because the page object is
    ''' rebuilt on each postback. For that reason imgupdate_Click reloads it before calling
    ''' GetValuse.
    ''' </summary>
    Private objTaxCode As New TTS.TaxCode
    Private objTaxCodes As New TTS.TaxCodes
    ''' <summary>
    ''' Passed as the third argument to TTS.Utilities.GetStatus, and nothing on this page changes it
    ''' from True.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True

    ''' <summary>
    ''' Reassigned by DataGrid and by both BindGrid overloads, so it always holds the result of the
    ''' most recent fetch.
    ''' </summary>
    Private dt As DataTable = New DataTable()
    ''' <summary>
    ''' The aliases TaxZoneName and StatusName, plus the Name, Formula and ID columns, are the exact
    ''' names BindGrid(strSearch) uses in its row filter. Renaming any of them breaks search.
    ''' </summary>
    Private strField() As String = {"tblTaxCode.TaxCodeId", "tblTaxCode.ID", "tblTaxCode.Name", "tblTaxCode.Formula", "tblTaxZone.Name as TaxZoneName", "tblStatus.Name as StatusName"}
    Private strFieldWithoutId() As String = {"tblTaxCode.ID", "tblTaxCode.Name", "tblTaxCode.Formula", "tblTaxCode.Name as TaxCodeName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Outer joins keep tax codes that have no matching zone or status, so those rows come back
    ''' with null names instead of being dropped.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblTaxZone on tblTaxCode.TaxZoneId = tblTaxZone.TaxZoneId", " LEFT OUTER JOIN tblStatus on tblTaxCode.StatusId = tblStatus.StatusId"}

#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session object type the request is sent to the login page, and nothing below
        ' runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on every request, postbacks included, so privileges and headers are set on each
        ' round trip.
        Call LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Preferences are looked up by the employee's account id on each request, although only
        ' the first-load branch reads them.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        If Not IsPostBack Then

            ' The page size is applied only on the first request.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNavigation As NavigationTag = DirectCast(Me.Page.FindControl("tagNavigation"), System.Web.UI.UserControl)
            With tagNavigation
                .AddLink("Tax Code", "TaxCode.aspx")
            End With

            Dim tagMenu As MenuTag = DirectCast(Me.Page.FindControl("tagMenu"), System.Web.UI.UserControl)
            With tagMenu
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Currency and Tax"
                .strMenuSub = "Tax Code"
            End With

            ' Fills the grid first, then the status options, then the zone options; only the first
            ' request does this.
            DataGrid()
            FillStatusRadioList()
            TaxZoneDropDown()
        End If

        ' The ID label is hidden on every request, whatever the handlers do afterwards.
        LabID.Visible = False
    End Sub

#End Region

#Region "Genaral function"

    ''' <summary>
    ''' Each control is found by id and cast directly. If one is missing from the markup, the With
    ''' block works on Nothing and throws.
    ''' </summary>
    Private Sub LoadTag()

        Dim tagStartTags As StartTags = DirectCast(Me.Page.FindControl("tagStartTags"), System.Web.UI.UserControl)
        With tagStartTags
            .SetFilePrivileges()
        End With

        Dim tagHeader As HeaderTag = DirectCast(Me.Page.FindControl("tagHeader"), System.Web.UI.UserControl)
        With tagHeader
            .strHeader = "Tax Codes"
        End With

        Dim tagFormA As FormTagA = DirectCast(Me.Page.FindControl("tagFormA"), System.Web.UI.UserControl)
        With tagFormA
            .strHeader = "Tax Code"
        End With

        Dim tagFormC As FormTagC = DirectCast(Me.Page.FindControl("tagFormC"), System.Web.UI.UserControl)
        With tagFormC
            .strHeader = "Tax Codes"
        End With
    End Sub

#End Region

#Region "Status Function"
    Private Sub FillStatusRadioList()
        Dim arr As New ArrayList
        Try
            ' Response.Redirect ends the response, so the binding below never runs when fetching
            ' the statuses fails.
            arr = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = arr
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' A freshly loaded page starts on the first status option, while ClearValue later picks
        ' the second one.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Searches the status options in order for a value equal to the given id. If none matches, the
    ''' current selection stays as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim a As Integer = 0
        For a = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(a).Value Then
                radStatus.SelectedIndex = a
                Exit For
            End If
        Next
    End Sub
#End Region

#Region "TaxZone Function"
    Private Sub TaxZoneDropDown()
        Dim objTaxZone As New TTS.TaxZone
        Dim objTaxZones As New TTS.TaxZones
        Dim arr As New ArrayList

        Try
            ' The account id limits the zones to the current account.
            arr = objTaxZones.GetTaxZones(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddTaxZone.DataSource = arr
        ddTaxZone.DataValueField = "TaxZoneId"
        ddTaxZone.DataTextField = "Name"
        ddTaxZone.DataBind()
    End Sub

    Private Sub SetTaxZoneDropdown()
        ' Comparing a Guid to Nothing tests for Guid.Empty, so a record that was never loaded
        ' leaves the zone list untouched.
        If Not objTaxCode.TaxCodeId = Nothing Then
            Dim a As Integer = 0
            For a = 0 To ddTaxZone.Items.Count - 1
                ' Matches the record's zone id as a string against the option values. A zone that
                ' is not in the list leaves the selection unchanged.
                If objTaxCode.TaxZoneId.ToString = ddTaxZone.Items(a).Value Then
                    ddTaxZone.SelectedIndex = a
                    ddTaxZone.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Tax Codes Function"
    ''' <summary>
    ''' Binds the unsorted and unfiltered table, so every save, update or delete that calls this
    ''' drops any active sort or search from the view.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objTaxCodes.GetTaxCodeDataTable(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result shows the "(No Tax Code found)" label instead of leaving a blank grid.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>" & "(No Tax Code found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        ' Rebinds with the stored sort but with no search filter, so changing the page discards an
        ' active search. The form and the search box are cleared to match.
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""

    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging

        ' The row's data key is the value GetValuse later parses as a Guid and passes to GetById,
        ' SetStatusGUID and TaxCodeId.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""

    End Sub

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' The sort direction toggles only when the same column is clicked again. For example,
        ' clicking Name three times gives " ASC", " DESC", " ASC", and clicking another column
        ' resets the direction to " ASC".
        If ViewState("sortExpr") = e.SortExpression Then
            If Not ViewState("sortExprType") Is Nothing Then
                If ViewState("sortExprType") = " DESC" Then
                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ' The leading space lets BindGrid concatenate the column and the direction directly,
            ' giving "Name ASC".
            ViewState("sortExprType") = " ASC"
        End If
        ViewState("sortExpr") = e.SortExpression

        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()

        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Fetches the full table again. It applies the sort from ViewState when one exists and
    ''' otherwise returns the table's default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objTaxCodes.GetTaxCodeDataTable(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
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
    ''' Filters a fresh copy of the table by the search text and ignores any stored sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objTaxCodes.GetTaxCodeDataTable(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        Dim x As String = strSearch
        Dim regex As New Regex("[^0-9]")
        ' Keeps only the digits so that an ID can be matched too. For example, "TC-12a" becomes
        ' "12" and searches ID 12. Text with no digits, or too many digits for an Integer, fails
        ' TryParse and leaves nSearch at 0, which adds "ID in (0)" to the filter.
        x = regex.Replace(x, "")
        Dim nSearch As Integer = 0
        Integer.TryParse(x, nSearch)
        ' Wraps [, ], * and % in brackets so the LIKE treats them as literals, and doubles single
        ' quotes. For example, "5%" becomes "5[%]" and "O'Neil" becomes "O''Neil".
        Dim strValue As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]*%]", "[$0]").Replace("'", "''")
        ' A row matches if any one of the text columns contains the search value or its ID equals
        ' the extracted number.
        dv.RowFilter = "Name LIKE '%" & strValue & "%' Or Formula LIKE '%" & strValue & "%' Or StatusName LIKE '%" & strValue & "%' Or TaxZoneName LIKE '%" & strValue & "%' Or ID in (" & nSearch & ")"

        Return dv

    End Function

    ''' <summary>
    ''' Returns the form to add mode. Clearing IDExpr is what makes the next GetValuse take the
    ''' create branch.
    ''' </summary>
    Private Sub ClearValue()

        txtID.Text = ""
        txtName.Text = ""
        txtFormula.Text = ""
        ddTaxZone.SelectedIndex = -1
        ' A cleared form defaults to the second status option, unlike the first-load default of
        ' index 0.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub

    Private Sub SetValue(ByVal strID As String)

        Try
            objTaxCode = objTaxCodes.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' An ID of 0 is shown as an empty box. IIf evaluates both branches before choosing one.
        txtID.Text = IIf(objTaxCode.ID = 0, "", objTaxCode.ID)
        txtName.Text = objTaxCode.Name.ToString
        txtFormula.Text = objTaxCode.Formula.ToString

        SetTaxZoneDropdown()
        Call SetValuesStatus(objTaxCode.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' JavaScriptStringEncode escapes quotes in the name so the confirm string stays valid
        ' JavaScript.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete TaxCode named " + HttpUtility.JavaScriptStringEncode(objTaxCode.Name) + " ?')"

    End Sub

#End Region

#Region "Command Button Click"
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim a As String = txtSearch.Text.ToString
        ' An empty search box falls back to the full, sorted list.
        If a.Length > 0 Then
            Grd.DataSource = BindGrid(a)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not ViewState("IDExpr") Is Nothing Then

            Try
                ' Reloads the stored record first, so that fields not shown on the form keep their
                ' saved values when GetValuse overwrites the rest.
                objTaxCode = objTaxCodes.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            Call GetValuse(True)
            Call SaveValues()
            Call ClearValue()

            upAddIn.Visible = False

            ' Rebinds unsorted and unfiltered after saving.
            Call DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Call ClearValue()
        upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Call ClearValue()
        ' Proposes the next ID as the account's IDCheck result plus one. For example, 7 gives 8.
        ' The user can still change it in the box.
        Dim a As Integer = objTaxCodes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = a.ToString

        upAddIn.Visible = True
    End Sub

    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' Deleting is done as a status change to this fixed status id followed by a normal
                ' save. The row is not removed by this page.
                objTaxCode = objTaxCodes.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            Call SaveValues()
            Call ClearValue()

            upAddIn.Visible = False

            Call DataGrid()
            Grd.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Runs only in add mode, because ClearValue shows this button and SetValue hides it. IDExpr is
    ''' therefore empty, and GetValuse creates a new record.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        Call GetValuse()
        Call SaveValues()
        Call ClearValue()

        upAddIn.Visible = False
        Call DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Works like imgSave but keeps the panel open and pre-fills the next ID, so several codes can
    ''' be entered in a row.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click

        Call GetValuse()
        Call SaveValues()
        Call ClearValue()

        Dim a As Integer = objTaxCodes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = a.ToString

        Call DataGrid()
    End Sub

#End Region

#Region "Button Save"

    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If Not ViewState("IDExpr") Is Nothing Then
            ' Assigned before the status check, but if SetStatusGUID runs below, its returned
            ' object replaces objTaxCode entirely.
            objTaxCode.TaxCodeId = New Guid(ViewState("IDExpr").ToString)

            ' The status is saved through SetStatusGUID only when the chosen option differs from
            ' the stored status.
            If objTaxCode.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                'Nothing to do
            Else
                objTaxCode = objTaxCodes.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            ' Converts the server's local time into the employee's time zone before stamping the
            ' modification.
            objTaxCode.ModificationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTaxCode.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)

        Else
            ' In the create branch the status, status-change date, creator and creation date are
            ' set once. None of these are touched on update.
            objTaxCode.StatusId = New Guid(radStatus.SelectedItem.Value)
            objTaxCode.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTaxCode.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objTaxCode.CreationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

        End If
        objTaxCode.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        ' Empty text becomes 0; any other text is converted to the ID implicitly. Non-numeric text
        ' throws here, and nothing in this method catches it.
        objTaxCode.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objTaxCode.Name = txtName.Text.ToString
        objTaxCode.Formula = txtFormula.Text.ToString
        ' The selected zone is stored as a Guid.
        objTaxCode.TaxZoneId = DropDownValue(ddTaxZone)


    End Sub

    Private Sub SaveValues()
        Try
            ' Only TTS.TSException is sent to the error page. Any other exception propagates out
            ' of the handler.
            objTaxCodes.Save(objTaxCode, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Guid.Empty when the list has no items. Otherwise it parses the selected value, which
    ''' must be a valid Guid.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim gdValue As Guid
        If dd.Items.Count > 0 Then
            gdValue = New Guid(dd.SelectedItem.Value)
        End If

        Return gdValue
    End Function
#End Region

#Region "Export Button"
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnWord.Click
        ' Renders a DataGrid of the full, unsorted and unfiltered table as HTML and sends it with
        ' a Word content type and a .doc name.
        With HttpContext.Current.Response
            .Clear()
            .Charset = ""
            .ContentType = "application/vnd.ms-word "
            .AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
            Using sw As New StringWriter()
                Using hw As New HtmlTextWriter(sw)

                    Dim table As New DataGrid
                    Try
                        table.DataSource = objTaxCodes.GetTaxCodeDataTable(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        .Redirect("ErrorPage.aspx")
                    End Try
                    table.DataBind()
                    table.RenderControl(hw)
                    'write out to the response stream
                    .Write(sw.ToString())
                    ' Ending the response stops the rest of the page lifecycle, so only the
                    ' rendered table is sent.
                    .End()
                End Using
            End Using
        End With
    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnExcel.Click
        ' Sends the same HTML table rendering as the Word export, under an Excel content type and
        ' an .xls name.
        With HttpContext.Current.Response
            .Clear()
            .Charset = ""
            .ContentType = "application/vnd.ms-excel"
            .AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
            Using sw As New StringWriter()
                Using hw As New HtmlTextWriter(sw)

                    Dim table As New DataGrid
                    Try
                        table.DataSource = objTaxCodes.GetTaxCodeDataTable(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        .Redirect("ErrorPage.aspx")
                    End Try
                    table.DataBind()
                    table.RenderControl(hw)

                    .Write(sw.ToString())
                    .End()
                End Using
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Renders the same HTML table, then has iTextSharp's HTMLWorker parse it into an A4 PDF with
    ''' margins of 10, 10, 10 and 0 points, written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnPDF.Click
        With HttpContext.Current.Response
            .Clear()
            .Charset = ""
            .ContentType = "application/pdf"
            .AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
            Using sw As New StringWriter()
                Using hw As New HtmlTextWriter(sw)

                    Dim table As New DataGrid
                    Try
                        table.DataSource = objTaxCodes.GetTaxCodeDataTable(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        .Redirect("ErrorPage.aspx")
                    End Try

                    table.DataBind()

                    table.RenderControl(hw)

                    Dim sr As New StringReader(sw.ToString())
                    Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                    Dim htmlparser As New HTMLWorker(pdfDoc)
                    PdfWriter.GetInstance(pdfDoc, .OutputStream)
                    pdfDoc.Open()
                    htmlparser.Parse(sr)
                    ' Closing the document must happen before Flush so the finished PDF reaches
                    ' the client before the response ends.
                    pdfDoc.Close()
                    .Flush()
                    .End()

                End Using
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Builds CSV text by hand: a header line of column names, then one line per row, each line
    ''' ending in CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt1 As DataTable = New DataTable()
        Dim sb As New StringBuilder()
        Try
            dt1 = objTaxCodes.GetTaxCodeDataTable(True, "", 0, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Column names are written unquoted and each value is followed by a comma, so every line
        ' ends with a trailing comma.
        For k As Integer = 0 To dt1.Columns.Count - 1
            'add separator
            sb.Append(dt1.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        ' The row loop walks the columns in the same order as the header, keeping values aligned
        ' with their names.
        For i As Integer = 0 To dt1.Rows.Count - 1
            For k As Integer = 0 To dt1.Columns.Count - 1
                'add separator
                sb.Append(CsvField(dt1.Rows(i)(k).ToString()) + ",")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Quotes a value only if it contains a comma, quote, CR or LF, and doubles any inner quotes.
    ''' For example, a,"b" becomes "a,""b""".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function
#End Region

End Class
