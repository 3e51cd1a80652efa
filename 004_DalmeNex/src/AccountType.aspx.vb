' Lists account types in a paged, sortable grid, edits them in an add/edit panel, and exports the
' list as Word, Excel, PDF or CSV downloads. The selected row's key is kept in
' ViewState("IDExpr"). Its presence puts the form in edit mode: SetValue fills the form, GetValuse
' copies the key onto the entity, and imgupdate/imgDelete act on it. ClearValue removes the key
' and returns the form to insert mode. Sort column and direction also live in ViewState, and only
' BindGrid() applies them. Every data call that fails stores the exception in
' Session("ses_objException") and redirects to ErrorPage.aspx.
Imports TTS
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Class AccountType
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Reloaded on every request in Page_Load from the signed-in employee's AccountId; only its
    ''' PageSize is used, and only on first load.
    ''' </summary>
    Private GeneralPreferences As New GeneralPreferences
    Private GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Entity being edited: filled by SetValue or imgupdate_Click, overwritten from the form by
    ''' GetValuse, persisted by SaveValues. On an add, it is the fresh instance created for this
    ''' request.
    ''' </summary>
    Private objAccountType As New TTS.AccountType
    Private objAccountTypes As New AccountTypes
    Private dt As New DataTable
    ''' <summary>
    ''' The grid reads this list, which includes the id column; the exports use strFieldWithoutId,
    ''' so the id column is left out of exported files.
    ''' </summary>
    Private strField() As String = {"tblAccountType.AccountTypeId", "tblAccountType.Name"}
    Private strFieldWithoutId() As String = {"tblAccountType.Name"}
    Private strJoin() As String = {}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Put user code to initialize the page here
        If (Session("ses_object_type") Is Nothing) Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on postbacks too, so the user controls get privileges and headers on every request,
        ' not only the first.
        LoadTag()
        ' Registered on every request so the client-side table setup runs again after each
        ' postback.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' On postbacks the grid keeps its rows from ViewState, and the event handlers below rebind
        ' it when needed.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim panelNavigation As UserControl = Page.FindControl("tagNavigation")
            Dim odNavigation As NavigationTag = panelNavigation
            With odNavigation
                .AddLink("Account Type", "AccountType.aspx")
            End With
            Dim panelMenu As UserControl = Page.FindControl("tagMenu")
            Dim odmenu As MenuTag = panelMenu
            odmenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            odmenu.strMenuItem = "Additional  Setup"
            odmenu.strMenuSub = "Account Type"
            ' The first bind is unsorted and unfiltered.
            DataGrid()

        End If
    End Sub

    Private Sub LoadTag()
        Dim panelStartTags As UserControl = Page.FindControl("tagStartTags")
        Dim odStartTags As StartTags = panelStartTags
        odStartTags.SetFilePrivileges()

        Dim panelHeader As UserControl = Page.FindControl("tagHeader")
        Dim odHeader As HeaderTag = panelHeader
        odHeader.strHeader = "Account Types"

        Dim panelFormA As UserControl = Page.FindControl("tagFormA")
        Dim odFormA As FormTagA = panelFormA
        odFormA.strHeader = "Account Type"

        Dim paneltagFormC As UserControl = Page.FindControl("tagFormC")
        Dim odtagFormC As FormTagC = paneltagFormC
        odtagFormC.strHeader = "Account Types"
    End Sub

    ''' <summary>
    ''' Rebinds the full list without the saved sort, so after a save or delete the grid returns to
    ''' the store's order. Zero rows, e.g. an empty table, shows the no-record label instead.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objAccountTypes.GetAccountTypeDataTable(, , strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        If (dt.Rows.Count <= 0) Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Account Type found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

#Region "PagingAndSorting"
    ''' <summary>
    ''' Paging goes through BindGrid() so the saved sort stays, but the search box is emptied and
    ''' the full list reloads, dropping any search filter.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex() = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Selecting a row loads it into the form, switches the buttons to update/delete, and stores
    ''' its key for the later update, delete and GetValuse calls.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex()).Value().ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex()).Value().ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the column already sorted flips direction; a different column starts ascending.
    ''' E.g. Name gives "Name ASC", Name again gives "Name DESC". If the direction was never set, a
    ''' repeat click leaves it unset.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If ViewState("sortExpr") = e.SortExpression Then
            If Not (ViewState("sortExprType") Is Nothing) Then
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
    ''' Reloads the full table and, when a sort was saved, builds a DataView whose Sort is the
    ''' column plus " ASC" or " DESC", e.g. "Name DESC".
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objAccountTypes.GetAccountTypeDataTable(, , strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not (ViewState("sortExpr") Is Nothing) Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Search overload: reloads the full table, ignores any saved sort and filters in memory on
    ''' Name.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objAccountTypes.GetAccountTypeDataTable(, , strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        Dim strNo As String = strSearch
        Dim strNoNum As Regex = New Regex("[^0-9]")
        strNo = strNoNum.Replace(strNo, "")
        Dim strNumber As Integer
        Integer.TryParse(strNo, strNumber)

        ' *, %, [ and ] are wrapped in brackets so the DataView LIKE treats them literally, and
        ' single quotes are doubled so the literal stays closed. E.g. "50%" becomes Name LIKE
        ' '%50[%]%'.
        dv.RowFilter = "Name LIKE '%" & Regex.Replace(strSearch, "[\*%\[\]]", "[$0]").Replace("'", "''") & "%'"
        Return dv
    End Function
#End Region

#Region "Click"
    ''' <summary>
    ''' Resets the form to insert mode. Removing IDExpr here is what stops GetValuse from giving the
    ''' next saved entity an existing id.
    ''' </summary>
    Private Sub ClearValue()
        txtName.Text = ""
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads the record by key and switches the form to edit mode: Save and Save More are hidden,
    ''' Delete and Update are shown.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objAccountType = objAccountTypes.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtName.Text = objAccountType.Name.ToString()

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The name is JavaScript-encoded so quotes in it cannot end the confirm string early; a
        ' declined confirm returns false and cancels the postback.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete AccountType named " & HttpUtility.JavaScriptStringEncode(objAccountType.Name) & " ?')"
    End Sub

    ''' <summary>
    ''' Empty search text shows the full list with the saved sort; otherwise the filtered view is
    ''' shown unsorted.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch = txtSearch.Text.ToString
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
    ''' The record is reloaded from the store before GetValuse, so only Name comes from the form and
    ''' every other loaded field is saved back unchanged.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not (ViewState("IDExpr") Is Nothing) Then
            'We are updating current object
            Try
                objAccountType = objAccountTypes.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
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
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes by the stored key, then resets the form and rebinds the unsorted full list.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not (ViewState("IDExpr") Is Nothing) Then
            Try
                objAccountTypes.DeleteAccountType(ViewState("IDExpr").ToString)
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
    ''' Reached in insert mode, where IDExpr is absent, so the entity keeps the id it was created
    ''' with before saving.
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
    ''' Same as imgSave_Click but leaves the panel open for the next entry and does not move focus.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub
#End Region

#Region "Get and Save"
    ''' <summary>
    ''' bEdit is not read here; edit mode is decided only by IDExpr, which must hold Guid text or
    ''' the Guid constructor throws.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Not (ViewState("IDExpr") Is Nothing) Then
            'ID Always Current ID
            objAccountType.AccountTypeId = New System.Guid(ViewState("IDExpr").ToString)
        End If
        objAccountType.Name = txtName.Text.ToString()
    End Sub

    Private Sub SaveValues()
        Try
            ' Only TSException is caught here; any other exception type passes up to the caller.
            objAccountTypes.Save(objAccountType, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' With no items nothing is returned, so the function yields the default Guid value; otherwise
    ''' the selected item's value is parsed as a Guid.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As System.Guid
        If (dd.Items.Count > 0) Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function
#End Region

#Region "Excel"

    ' EXPROT TO WORD EXPORT
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnWord.Click
        ' Renders a DataGrid of the list as HTML and sends it under a .doc name. Response.End
        ' stops the page's normal markup from being appended to the file.
        Dim response As HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")


        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountTypes.GetAccountTypeDataTable(, , strFieldWithoutId, strJoin)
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
    ''' Same HTML rendering as the Word export, sent under an .xls name and Excel content type.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnExcel.Click
        Dim response As HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountTypes.GetAccountTypeDataTable(, , strFieldWithoutId, strJoin)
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

    ' EXPROT TO PDF EXPORT
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnPDF.Click
        ' The DataGrid HTML is parsed by HTMLWorker into an A4 document. The margins are 10 points
        ' left, right and top and 0 bottom.
        Dim response As HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountTypes.GetAccountTypeDataTable(, , strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open; Parse must run between Open and Close.
                ' Close finishes the PDF on the response stream.
                PdfWriter.GetInstance(pdfDoc, response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                response.End()
            End Using
        End Using
    End Sub


    ' EXPROT TO CSV EXPORT
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        ' Buffering holds headers and body until Flush, so the download is sent as one response.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' Local table shadows the page field, so exporting does not change the grid's data.
        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Try
            dt = objAccountTypes.GetAccountTypeDataTable(, , strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Each field, including the last, is followed by a comma, so every line ends with one.
        ' E.g. a single Name column gives "Name," then CRLF.
        For column = 0 To dt.Columns.Count - 1
            sb.Append(CsvField(dt.Columns(column).ColumnName) + ",")
        Next
        sb.Append(vbCr & vbLf)
        For row = 0 To dt.Rows.Count - 1
            For column = 0 To dt.Columns.Count - 1
                sb.Append(CsvField(dt.Rows(row)(column).ToString()) + ",")
            Next
            sb.Append(vbCr & vbLf)
        Next

        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Values containing a comma, quote, CR or LF are quoted with inner quotes doubled. E.g. He
    ''' said "hi", ok becomes "He said ""hi"", ok"; other values pass through unchanged.
    ''' </summary>
    Private Function CsvField(ByVal value As String) As String
        If value.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

#End Region

End Class
