' Lists, searches, sorts, edits and exports the current account's working types, all backed by
' GetWorkingTypeDataTable and GetById on a TTS.WorkingTypes instance. Page_Load sets up the shared
' header tags on every request and fills the grid and status list only on the first request.
' Selecting a row loads it into the form and stores its key in ViewState("IDExpr"); GetValuse
' treats a stored key as an edit and a missing key as a new record, and SaveValues then persists
' objWorkingType. The page object is rebuilt on each postback, so anything kept between requests
' lives in ViewState (IDExpr, sortExpr, sortExprType) or the session.
Imports TTS
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.UI
Imports System.IO
Imports System.Text.RegularExpressions

Public Class WorkingType
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced on every request by the account's preferences from GeneralPreferencess.GetById;
    ''' only its PageSize is read here.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Working record for the current postback; it starts empty on each request and is filled by
    ''' GetById or SetStatusGUID before GetValuse copies the form into it.
    ''' </summary>
    Dim objWorkingType As New TTS.WorkingType
    Dim objWorkingTypes As New TTS.WorkingTypes
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim dt As New DataTable
    ''' <summary>
    ''' Grid column list; it includes WorkingTypeId, which GetValuse later parses with New Guid, so
    ''' the selected grid key must be a GUID string.
    ''' </summary>
    Dim strField() As String = {"tblWorkingType.WorkingTypeId", "tblWorkingType.ID", "tblWorkingType.Code", "tblWorkingType.Name", "tblWorkingType.SortOrder", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns without WorkingTypeId, used by all four exports so exported files carry no GUID
    ''' column.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblWorkingType.ID", "tblWorkingType.Code", "tblWorkingType.Name", "tblWorkingType.SortOrder", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' A left outer join keeps working types whose StatusId has no tblStatus row; their StatusName
    ''' comes back null.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblWorkingType.StatusId = tblStatus.StatusId"}
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Unauthenticated requests are sent to Login.aspx; Redirect ends the request, so nothing
        ' below runs for them.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on every request, postbacks included, so the header tags and file privileges are
        ' set each time.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        ' Page size, navigation, menu, grid and status list are set up on the first request only;
        ' on postbacks the controls keep their state.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size

            Dim tagNavigation As UserControl = DirectCast(Page.FindControl("tagNavigation"), UserControl)
            Dim objNav As NavigationTag = tagNavigation
            With objNav
                .AddLink("Working Type", "WorkingType.aspx")
            End With
            Dim tagMenu As UserControl = DirectCast(Page.FindControl("tagMenu"), UserControl)
            Dim objmenu As MenuTag = tagMenu
            objmenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            objmenu.strMenuItem = "Timesheet Setup"
            objmenu.strMenuSub = "Working Type"
            DataGrid()
            FillStatusRadioList()
        End If
        LabID.Visible = False
    End Sub

    Private Sub LoadTag()
        Dim tagStartTags As UserControl = DirectCast(Page.FindControl("tagStartTags"), UserControl)
        Dim objStartTag As StartTags = tagStartTags
        objStartTag.SetFilePrivileges()
        Dim tagHeader As UserControl = DirectCast(Page.FindControl("tagHeader"), UserControl)
        Dim objHeader As HeaderTag = tagHeader
        objHeader.strHeader = "Working Types"
        Dim tagFormA As UserControl = DirectCast(Page.FindControl("tagFormA"), UserControl)
        Dim objFormA As FormTagA = tagFormA
        objFormA.strHeader = "Working Type"
        Dim tagFormC As UserControl = DirectCast(Page.FindControl("tagFormC"), UserControl)
        Dim objFormC As FormTagC = tagFormC
        objFormC.strHeader = "Working Types"
    End Sub

    ''' <summary>
    ''' Binds the status radio list from Utilities.GetStatus and preselects the first item; if
    ''' GetStatus throws, the redirect ends the request before binding.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim GetArray As New ArrayList
        Try
            GetArray = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = GetArray
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Linear search over the radio items for a matching StatusId value; if none matches, the
    ''' current selection is left as it was.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        For i As Integer = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads every working type for the account and binds it in the table's own order, ignoring
    ''' any sort held in ViewState; the next sort or page change uses that sort again.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objWorkingTypes.GetWorkingTypeDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strField, strJoin)
        Catch ex As Exception
            ' Response.Redirect ends the request here, so the grid is never bound to a half-loaded
            ' table.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' An empty result still binds the grid but shows the "No Working Type found" label
        ' instead.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Working Type found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Paging rebinds through the unfiltered BindGrid, so the sort is kept but any search filter is
    ''' dropped, which is why the search box is also cleared.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Loads the selected row into the form and records its key in ViewState("IDExpr"); that key
    ''' switches update, delete and GetValuse into edit mode on later postbacks.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Same column clicked again flips the direction; a new column always starts ascending.
    ''' Example: Name first gives " ASC", Name again gives " DESC", then Code resets to " ASC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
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
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Re-queries the account's working types and applies the stored sort, if any; with no sort
    ''' stored, the table's default view is returned.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim objDataView As New DataView
        Try
            dt = objWorkingTypes.GetWorkingTypeDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            objDataView = New DataView
            objDataView.Table = dt
            ' The direction keeps its leading space, so "Name" & " DESC" gives the sort string
            ' "Name DESC".
            objDataView.Sort() = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            objDataView = dt.DefaultView
        End If
        Return objDataView
    End Function

    ''' <summary>
    ''' Builds a filtered, unsorted view matching the search text against Code, Name, SortOrder and
    ''' ID.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim objDataView As New DataView
        Try
            dt = objWorkingTypes.GetWorkingTypeDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        objDataView = New DataView
        objDataView.Table = dt
        objDataView.Sort() = String.Empty
        Dim result As String = strSearch
        ' Keeps only the digits of the search text for the numeric columns, e.g. "ab12c3" becomes
        ' "123" and matches SortOrder or ID 123.
        Dim reg As Regex = New Regex("[^0-9]")
        result = reg.Replace(result, "")
        Dim strNotAlphabet As Integer = 0
        ' When no digits remain, or the digit string overflows an Integer, TryParse fails and
        ' strNotAlphabet stays 0, so rows whose SortOrder or ID is 0 also match.
        Integer.TryParse(result, strNotAlphabet)
        ' Wraps [, ], * and % in brackets and doubles single quotes so they are taken literally
        ' inside the LIKE pattern, e.g. 50% becomes 50[%] and O'Neil becomes O''Neil.
        Dim strLikeSearch As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        objDataView.RowFilter = "Code LIKE '%" & strLikeSearch & "%' Or Name LIKE '%" & strLikeSearch & "%' Or SortOrder in (" & strNotAlphabet & ") Or ID in (" & strNotAlphabet & ")"
        Return objDataView
    End Function

    ''' <summary>
    ''' Resets the form to the add state: empty fields, no grid selection, no IDExpr, and Save
    ''' buttons shown instead of update and delete.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtCode.Text = ""
        txtName.Text = ""
        txtSortOrder.Text = ""
        ' Selects the second status item, whereas FillStatusRadioList initially selects the first.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Fetches the record by its GUID key, fills the form and switches the buttons to the edit
    ''' state.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objWorkingType = objWorkingTypes.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' A stored 0 is shown as a blank box, and GetValuse turns a blank box back into 0, so 0
        ' round-trips as empty.
        txtID.Text = IIf(objWorkingType.ID = 0, "", objWorkingType.ID)
        txtCode.Text = objWorkingType.Code.ToString
        txtName.Text = objWorkingType.Name.ToString
        txtSortOrder.Text = IIf(objWorkingType.SortOrder = 0, "", objWorkingType.SortOrder)
        SetValuesStatus(objWorkingType.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The name is JavaScript-encoded so quotes or backslashes in it cannot break the confirm()
        ' string literal.
        imgDelete.Attributes("onclick") = "javascript:return confirm('" & "Delete WorkingType named " & HttpUtility.JavaScriptStringEncode(objWorkingType.Name) & " ?" & "')"
    End Sub

    ''' <summary>
    ''' A non-empty search uses the filtering overload; an empty one shows everything with the
    ''' stored sort.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Does nothing unless a row was selected; the record is fetched again because objWorkingType
    ''' starts empty on each postback.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objWorkingType = objWorkingTypes.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' Must follow GetById so that GetValuse's status comparison sees the stored StatusId.
            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        ' Pre-fills the next ID as one more than the value IDCheck returns for the account, e.g. 7
        ' gives 8.
        Dim id As Integer = objWorkingTypes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = id.ToString
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Calls SetStatusGUID with a fixed status GUID and saves the object it returns; the form is
    ''' then reset and the grid reloaded.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objWorkingType = objWorkingTypes.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Reached only in add mode, since SetValue hides this button; IDExpr is Nothing, so GetValuse
    ''' fills the creation fields.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Saves like imgSave but keeps the form open and pre-fills the next ID for another entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        Dim id As Integer = objWorkingTypes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = id.ToString
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form into objWorkingType; the IDExpr branch fills the edit fields and the other
    ''' branch fills the creation fields, and both then set account, ID, code, name and sort order.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objWorkingType.WorkingTypeId = New Guid(ViewState("IDExpr").ToString)
            ' Only a changed radio selection replaces objWorkingType with the object SetStatusGUID
            ' returns; an unchanged status keeps the loaded object.
            If objWorkingType.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objWorkingType = objWorkingTypes.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Timestamps are converted from server time into the employee's time zone, looked up
            ' by its ID; an unknown ID makes FindSystemTimeZoneById throw.
            objWorkingType.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objWorkingType.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objWorkingType.StatusId = New Guid(radStatus.SelectedItem.Value)
            objWorkingType.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objWorkingType.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objWorkingType.CreationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objWorkingType.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' Blank means 0; other text is converted implicitly to a number, so non-numeric text
        ' throws here.
        objWorkingType.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objWorkingType.Code = txtCode.Text.ToString
        objWorkingType.Name = txtName.Text.ToString
        objWorkingType.SortOrder = IIf(txtSortOrder.Text = "", 0, txtSortOrder.Text)
    End Sub

    ''' <summary>
    ''' Only TSException is caught and shown on ErrorPage.aspx; any other exception from Save
    ''' propagates out of the handler.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objWorkingTypes.Save(objWorkingType, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

#Region "Export"

    ''' <summary>
    ''' Writes the grid as HTML with a Word content type and ends the response, so the browser
    ''' downloads the markup as a .doc file.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using stringWrite As New StringWriter()

            Using htmlWrite As New HtmlTextWriter(stringWrite)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objWorkingTypes.GetWorkingTypeDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                ' Renders the DataGrid into the in-memory writer, so the exported markup is
                ' complete before anything is written to the response.
                dg.RenderControl(htmlWrite)
                response.Write(stringWrite.ToString())
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, served with an Excel content type as a .xls file.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using stringWrite As New StringWriter()

            Using htmlWrite As New HtmlTextWriter(stringWrite)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objWorkingTypes.GetWorkingTypeDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(htmlWrite)
                response.Write(stringWrite.ToString())
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the grid to HTML, then converts it to PDF with iTextSharp's HTMLWorker and streams
    ''' the result straight to the response.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using stringWrite As New StringWriter()

            Using htmlWrite As New HtmlTextWriter(stringWrite)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objWorkingTypes.GetWorkingTypeDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(htmlWrite)

                Dim stringRead As New StringReader(stringWrite.ToString())
                ' A4 page with 10-point margins on the left, right and top and none at the bottom.
                Dim doc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(doc)
                ' Binds the PDF writer to the response output stream, so the document is written
                ' as HTMLWorker parses into it and is complete after Close.
                iTextSharp.text.pdf.PdfWriter.GetInstance(doc, response.OutputStream)
                doc.Open()
                htmlparser.Parse(stringRead)
                doc.Close()

                response.Flush()
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a CSV in memory from the same export columns and writes it with a text content type.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New Data.DataTable
        Dim sb As New Text.StringBuilder
        Try
            dt = objWorkingTypes.GetWorkingTypeDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For i As Integer = 0 To dt.Columns.Count - 1
            ' Header names are written unquoted and each is followed by a comma, so every line
            ' ends with a trailing comma.
            sb.Append(dt.Columns(i).ColumnName + ","c)
        Next
        sb.Append(vbCr & vbLf)
        For j As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                ' Each value is quoted with its inner quotes doubled, e.g. He said "hi" becomes
                ' "He said ""hi""",.
                sb.Append("""" & dt.Rows(j)(k).ToString().Replace("""", """""") & """" & ","c)
            Next
            sb.Append(vbCr & vbLf)
        Next

        Response.Output.Write(sb.ToString)
        Response.Flush()
        Response.End()
    End Sub

#End Region

End Class
