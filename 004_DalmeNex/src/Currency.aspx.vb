' Maintains the currency list: a paged, sortable GridView shows each currency, selecting a row
' loads it into a form for update or delete, and the same form adds new ones. The page can also
' search by name or symbol and export the list as Word, Excel, PDF or CSV. Page_Load checks the
' session, fills the shared page tags, loads the account's preferences and binds the grid on first
' load only; after that, button and grid handlers rebind it. The selected currency's id is kept in
' ViewState("IDExpr") between postbacks, and the sort column and direction in
' ViewState("sortExpr") and ViewState("sortExprType"). ClearValue and SetValue switch the form
' between add mode and edit mode.
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.ScriptManager
Imports AjaxControlToolkit

Public Class Currency
    Inherits System.Web.UI.Page

#Region " VARIABLE "
#Region " Declare variable "
    Protected WithEvents hd As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents frm As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ToolkitScriptManager1 As AjaxControlToolkit.ToolkitScriptManager
    Protected WithEvents panelUpdateProgress As System.Web.UI.WebControls.Panel
    Protected WithEvents UpdateProg1 As System.Web.UI.UpdateProgress
    Protected WithEvents ModalProgress As AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents tagStartTags As StartTags
    Protected WithEvents tagMenu As MenuTag
    Protected WithEvents tagLeftMenu1 As LeftMenu
    Protected WithEvents tagHeader As HeaderTag
    Protected WithEvents tagNavigation As NavigationTag
    Protected WithEvents upAdd As System.Web.UI.UpdatePanel
    Protected WithEvents upAddIn As System.Web.UI.UpdatePanel
    Protected WithEvents tagFormA As FormTagA
    Protected WithEvents txtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvName As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtSymbol As System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvSymbol As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents btnSaveMore As System.Web.UI.WebControls.Button
    Protected WithEvents imgSave As System.Web.UI.WebControls.Button
    Protected WithEvents imgupdate As System.Web.UI.WebControls.Button
    Protected WithEvents imgDelete As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents tagFormB As FormTagB
    Protected WithEvents tagFormC As FormTagC
    Protected WithEvents upSearch As System.Web.UI.UpdatePanel
    Protected WithEvents txtSearch As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents btnExcel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnWord As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnPDF As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnCSV As System.Web.UI.WebControls.ImageButton
    Protected WithEvents upGrid As System.Web.UI.UpdatePanel
    Protected WithEvents Grd As System.Web.UI.WebControls.GridView
    Protected WithEvents lblNoRecordMessage As System.Web.UI.WebControls.Label
    Protected WithEvents btnback As System.Web.UI.WebControls.Button
    Protected WithEvents btnAdd As System.Web.UI.WebControls.Button
    Protected WithEvents FormTagD As FormTagD

    ''' <summary>
    ''' Replaced on every request in Page_Load by the preferences of the logged-in account; its
    ''' PageSize sets the grid's page size on first load.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Working entity for the form: SetValue and imgupdate_Click load it by id, GetValuse copies
    ''' the text boxes into it, and SaveValues persists it. Page fields are rebuilt on each request,
    ''' so an add starts from a fresh instance.
    ''' </summary>
    Dim objCurrency As New TTS.Currency
    Dim objCurrencys As New TTS.Currencys
    Dim dt As New DataTable
    ''' <summary>
    ''' Grid queries include CurrencyId, which row selection reads back through DataKeys; the
    ''' exports use strFieldWithoutId so the id column is left out of the downloaded files.
    ''' </summary>
    Dim strField() As String = {"tblCurrency.CurrencyId", "tblCurrency.Name", "tblCurrency.Symbol"}
    Private strFieldWithoutId() As String = {"tblCurrency.Name", "tblCurrency.Symbol"}
    Dim strJoin() As String = {}


#End Region

#End Region

#Region " Page Load "
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a ses_object_type session entry the user is sent to Login.aspx, and Response.End
        ' stops the rest of the page from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Here we specify our own load function to fill out tags
        LoadTag()

        ' This will allow your scroll tables to resize responsively
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Runs on postbacks too, looking up preferences by the AccountId of the session's employee
        ' object.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Page size, breadcrumb and menu settings are set once; ViewState keeps them on postbacks,
        ' where event handlers rebind the grid instead.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim navigation As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)
            With navigation
                .AddLink("Currency", "Currency.aspx")
            End With
            Dim menu As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            With menu
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Currency and Tax"
                .strMenuSub = "Currency"
            End With

            ' This is where you do all your database work
            DataGrid()
        End If

    End Sub

    '---------------------------
    ' NOTE: This function allows you to set more specifics about the tags on the page here
    ' It allows for you to share tags between pages
    Private Sub LoadTag()
        ' LoadTag runs on every request, not just the first load, so privileges and the headers of
        ' these shared tags are applied on postbacks as well.
        Dim StartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        With StartTags
            .SetFilePrivileges()
        End With

        Dim tag As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        With tag
            .strHeader = "Currencies"
        End With

        Dim tagFormA As FormTagA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        With tagFormA
            .strHeader = "Currency"
        End With

        Dim tagFormC As FormTagC = DirectCast(Page.FindControl("tagFormC"), FormTagC)
        With tagFormC
            .strHeader = "Currencies"
        End With

    End Sub
#End Region

#Region " Grid Control "
    Private Sub DataGrid()
        Try
            ' Fetches the full list with no sort or filter. On failure the exception is stored for
            ' ErrorPage.aspx, and Response.Redirect ends the request, so binding below is not
            ' reached.
            dt = objCurrencys.GetCurrencyDataTable("", "", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result still binds the grid but shows the "No Currency found" message under it.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Currency found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Paging goes through BindGrid() so the saved sort order stays. The search filter is not kept,
    ''' so the search box is emptied to match, and the edit form is reset so it does not point to a
    ''' row on another page.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(sender As Object, e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The row's data key is the currency id. SetValue fills the form and switches to edit
        ' mode, and the id is saved in ViewState so Update or Delete on a later postback know
        ' which record to act on.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the current sort column flips the direction; clicking a new column starts
        ' ascending. For example, Name gives "Name ASC", Name again gives "Name DESC", and Symbol
        ' then gives "Symbol ASC". The leading space in " ASC"/" DESC" is needed because BindGrid
        ' joins column and direction with no separator.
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
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Fetches the full table again and applies the saved sort. When no column has been sorted yet,
    ''' the table's default view is returned in the order it came from the data layer.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objCurrencys.GetCurrencyDataTable("", "", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Search overload: it keeps rows whose Name or Symbol contains the text anywhere. Its sort is
    ''' cleared, so search results ignore the saved sort order.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objCurrencys.GetCurrencyDataTable("", "", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        Dim strTempo As String = strSearch
        Dim reg As New Regex("[^0-9]")
        strTempo = reg.Replace(strTempo, "")
        Dim id As Integer = Nothing
        Int32.TryParse(strTempo, id)

        ' The user's text is escaped before it goes into the quoted filter, so it is matched as
        ' literal characters.
        Dim strFilter As String = EscapeLikeValue(strSearch)
        dv.RowFilter = "Name LIKE '%" & strFilter & "%' Or Symbol LIKE '%" & strFilter & "%'"

        Return dv
    End Function

    ''' <summary>
    ''' In a DataView RowFilter, * and % are wildcards and brackets are special, so each of them is
    ''' wrapped in brackets to match literally. A single quote is doubled so it does not end the
    ''' string literal. For example, 50%'s becomes 50[%]''s.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In strValue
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

    ''' <summary>
    ''' Returns the form to add mode: empty inputs, no selected row, and no stored id. After this,
    ''' GetValuse does not set a CurrencyId, and only the Save and Save More buttons show.
    ''' </summary>
    Private Sub ClearValue()
        txtName.Text = ""
        txtSymbol.Text = ""
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Switches the form to edit mode for one currency. The delete button gets a browser confirm
    ''' whose text includes the name, encoded with JavaScriptStringEncode so a quote or backslash in
    ''' the name does not end the script string early.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objCurrency = objCurrencys.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtName.Text = objCurrency.Name.ToString()
        txtSymbol.Text = objCurrency.Symbol.ToString()

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Currency named " & HttpUtility.JavaScriptStringEncode(objCurrency.Name) & " ?')"
    End Sub

#End Region


#Region " Button Event "
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' An empty search box restores the full list with the saved sort, instead of filtering
        ' with an empty pattern.
        Dim strSearch As String = txtSearch.Text.ToString

        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ' Any row chosen before the search no longer matches the new grid contents, so the form is
        ' reset.
        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        ' With no stored id, for example after Cancel or a save, the click does nothing.
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' The record is reloaded from storage before the form fields are copied over it,
                ' so properties not on this form come from the stored record.
                objCurrency = objCurrencys.GetById(ViewState("IDExpr").ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            ' The order matters: GetValuse reads the text boxes and IDExpr, and ClearValue then
            ' empties both. Swapping them would save blank values.
            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            ' Rebinds the unsorted full list so the changed name or symbol shows at once.
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Runs only if the browser confirm set in SetValue returned true; cancelling it stops the
    ''' postback.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objCurrencys.DeleteCurrency(ViewState("IDExpr").ToString())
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

    ''' <summary>
    ''' Saves a new currency, then hides the form and shows the refreshed list.
    ''' </summary>
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub


    ''' <summary>
    ''' Same as Save, but the form panel stays open and empty for the next entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()

        DataGrid()
    End Sub

#End Region

#Region " Get / Set /Save Values "
    ''' <summary>
    ''' An id is copied only when a row is selected. In add mode objCurrency is the fresh instance
    ''' made for this request, so the entity carries only the name and symbol from the form.
    ''' </summary>
    Private Sub GetValuse(Optional bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objCurrency.CurrencyId = New Guid(ViewState("IDExpr").ToString())
        End If

        objCurrency.Name = txtName.Text.ToString()
        objCurrency.Symbol = txtSymbol.Text.ToString()
    End Sub

    Private Sub SaveValues()
        Try
            ' Only TTS.TSException is redirected to the error page; any other exception type goes
            ' up unhandled.
            objCurrencys.Save(objCurrency, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' New Guid throws a FormatException if the selected item's value is not a GUID string.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

#End Region

#Region " Export MS-WORD/MS-EXCEL/ PDF"
    ''' <summary>
    ''' The Word file is the HTML of a DataGrid built in memory from the list without ids, sent with
    ''' a Word content type and a .doc name. Response.End stops the page so only that markup is
    ''' sent.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        ' Sets the disposition to attachment so the browser downloads the file rather than showing
        ' it.
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'create instance of the datagrid
                Dim myDataGrid As New DataGrid
                Try
                    myDataGrid.DataSource = objCurrencys.GetCurrencyDataTable("", "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                myDataGrid.DataBind()

                myDataGrid.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same approach as the Word export, with an Excel content type and an .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'create instance of the datagrid
                Dim myDataGrid As New DataGrid
                Try
                    myDataGrid.DataSource = objCurrencys.GetCurrencyDataTable("", "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                myDataGrid.DataBind()

                myDataGrid.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same DataGrid HTML, then iTextSharp's HTMLWorker turns that markup into an A4
    ''' PDF written straight to the response stream. The margins are 10 points left, right and top
    ''' and 0 at the bottom.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'create instance of the datagrid
                Dim myDataGrid As New DataGrid
                Try
                    myDataGrid.DataSource = objCurrencys.GetCurrencyDataTable("", "", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                myDataGrid.DataBind()

                myDataGrid.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New html.simpleparser.HTMLWorker(pdfDoc)
                ' The writer must be attached before Open, and Close finishes the PDF output
                ' before Response.End.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)

                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub
#End Region

#Region " Export CSV "
    ''' <summary>
    ''' Builds the CSV in memory. The header row uses the raw column names, while each data value is
    ''' quoted by CsvField. Every line, header included, ends with a trailing comma and then CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt1 As New DataTable
        Dim sb As New StringBuilder

        Try
            dt1 = objCurrencys.GetCurrencyDataTable("", "", "", strFieldWithoutId, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        '  columns
        For k As Integer = 0 To dt1.Columns.Count - 1
            '  add separator
            sb.Append(dt1.Columns(k).ColumnName + ","c)
        Next
        '  append new line
        sb.Append(vbCr & vbLf)
        ' Each cell goes through ToString, so a DBNull becomes an empty quoted field.
        For i As Integer = 0 To dt1.Rows.Count - 1
            '  columns
            For k As Integer = 0 To dt1.Columns.Count - 1
                '  add separator
                sb.Append(CsvField(dt1.Rows(i)(k).ToString()) + ","c)
            Next
            '  append new line
            sb.Append(vbCr & vbLf)
        Next
        ' Buffering was on, so Flush sends the finished text and End stops the page from adding
        ' its own HTML.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Doubles each embedded quote and wraps the value in quotes, so commas and quotes stay inside
    ''' one field. For example, A"B becomes "A""B".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        Return """" & strValue.Replace("""", """""") & """"
    End Function
#End Region


End Class
