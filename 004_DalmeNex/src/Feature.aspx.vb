' Lists feature records in a paged, sortable and searchable grid, and edits them through a panel
' that serves both adding and editing. The panel also deletes records, the page exports the full
' list as Word, Excel, PDF or CSV, and the checkboxes in the grid link features to the signed-in
' employee's account. Selecting a row stores its key in ViewState("IDExpr"); the update and delete
' handlers read that key, and GetValuse copies it into the shared objFeature before SaveValues
' persists it. Sorting state lives in ViewState("sortExpr") and ViewState("sortExprType"), and
' BindGrid() applies it when paging, sorting or clearing a search. After each add, update or
' delete, DataGrid() rebinds the unsorted, unfiltered list.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Data
Imports TTS
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Class Feature
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Page_Load replaces this instance on every request with the preferences looked up for the
    ''' employee's account.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Shared working record. SetValue and imgupdate_Click load it, GetValuse overwrites its id and
    ''' name from the form, and SaveValues persists it; on an add it is the fresh instance made when
    ''' the page is built.
    ''' </summary>
    Dim objFeature As New TTS.Feature
    Dim objFeatures As New TTS.Features
    Dim objFeatureAccount As New TTS.FeatureAccount
    Dim objFeatureAccounts As New TTS.FeatureAccounts
    Dim colFeatureAccount As New ArrayList
    Dim dt As New DataTable
    ''' <summary>
    ''' The grid and the search filter use this list, which includes the id column; the exports use
    ''' strFieldWithoutId, so downloaded files carry only the name.
    ''' </summary>
    Dim strField As String() = {"tblFeature.FeatureId", "tblFeature.Name"}
    Dim strFieldWithoutId As String() = {"tblFeature.Name"}
    Dim strJoin As String() = {}
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A request without a session object type is sent to the login page before any other work
        ' runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        'START :: LOAD ALL TAGS
        LoadTag()

        '' ADD IF JAVASCRIPT IS REQUIRED IN PARTCULAR PAGE   
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())

        ' Page size, breadcrumb link, menu settings and the first binding are set only on the
        ' first request; postback handlers rebind the grid themselves.
        If IsPostBack = False Then
            Grd.PageSize = GeneralPreferences.PageSize().Size
            Dim cuscontrol As UserControl = Page.FindControl("tagNavigation")
            Dim objNav As NavigationTag = DirectCast(cuscontrol, NavigationTag)

            objNav.AddLink("Feature", "Feature.aspx")

            Dim tagMenus As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            tagMenus.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenus.strMenuItem = "Application Setup"
            tagMenus.strMenuSub = "Feature"
            DataGrid()

        End If
        ' Hidden on every load; btnUpdateAssign_Click runs after Load in the same request and
        ' makes it visible again, so the message shows only right after an assignment update.
        lblAssign.Visible = False
    End Sub

    ''' <summary>
    ''' Sets the captions on the page's user controls and calls SetFilePrivileges; Page_Load runs
    ''' this on every request, not only the first.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStarts As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        tagStarts.SetFilePrivileges()

        Dim tagsHeader As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        tagsHeader.strHeader = "Features"

        Dim tagsformA As FormTagA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        tagsformA.strHeader = "Feature"

        Dim tagsformC As FormTagC = DirectCast(Page.FindControl("tagFormC"), FormTagC)
        tagsformC.strHeader = "Features"

    End Sub
    ''' <summary>
    ''' Loads every feature with no sort or filter. When zero rows come back the grid is empty and
    ''' the "(No Feature found)" label is shown instead.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objFeatures.GetFeatureDataTable("", "", strField, Nothing)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Feature found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinds through BindGrid(), which reapplies the saved sort but not a search, and empties the
    ''' search box, so the new page is a page of the full list.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Fills the panel with the chosen record and keeps its key in ViewState, where the update and
    ''' delete handlers look for it.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Toggles the direction when the same column is clicked again and starts at ascending for a
    ''' new column. Example: clicking Name twice gives " ASC" and then " DESC"; clicking another
    ''' column resets to " ASC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not Me.ViewState("sortExprType") Is Nothing Then
                ' The leading space matters because BindGrid concatenates the direction directly
                ' onto the column name.
                If Me.ViewState("sortExprType") = " DESC" Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf Me.ViewState("sortExprType") = " ASC" Then
                    Me.ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            Me.ViewState("sortExprType") = " ASC"
        End If

        Me.ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Reloads the table on every call. With no saved sort it returns the table's default view;
    ''' otherwise it builds a view sorted by column plus direction, e.g. "Name" &amp; " DESC" gives
    ''' "Name DESC".
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvCurrent As New DataView
        Try
            dt = objFeatures.GetFeatureDataTable("", "", strField, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Me.ViewState("sortExpr") Is Nothing Then

            dvCurrent = dt.DefaultView

        Else
            dvCurrent = New DataView
            dvCurrent.Table = dt
            dvCurrent.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")

        End If

        Return dvCurrent

    End Function

    ''' <summary>
    ''' The search overload clears the sort, so search results ignore any sort the user chose and
    ''' match anywhere in the Name column.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvCurrent As New DataView
        Try
            dt = objFeatures.GetFeatureDataTable("", "", strField, Nothing)  '' Use For Other Table GetDataTable

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dvCurrent = New DataView

        dvCurrent.Table = dt
        dvCurrent.Sort = String.Empty

        Dim strSearchWithOutChar As String = strSearch
        Dim regex As New Regex("[^0-9]")
        strSearchWithOutChar = regex.Replace(strSearchWithOutChar, "")

        Dim iSearchForInt As Integer
        Integer.TryParse(strSearchWithOutChar, iSearchForInt)

        Dim sbFilter As New StringBuilder()
        ' Single quotes are doubled first so the value cannot close the filter's string literal.
        ' Then *, %, [ and ] are each wrapped in brackets so LIKE treats them as plain characters.
        ' Example: 50% becomes 50[%] and the filter becomes Name LIKE '%50[%]%'.
        For Each ch As Char In strSearch.Replace("'", "''")
            If ch = "*"c OrElse ch = "%"c OrElse ch = "["c OrElse ch = "]"c Then
                sbFilter.Append("[").Append(ch).Append("]")
            Else
                sbFilter.Append(ch)
            End If
        Next

        dvCurrent.RowFilter = "Name LIKE '%" & sbFilter.ToString() & "%'"

        Return dvCurrent

    End Function

    ''' <summary>
    ''' Returns the panel to add mode. Clearing IDExpr means the next GetValuse leaves FeatureId at
    ''' the working object's own value instead of a previously selected key.
    ''' </summary>
    Private Sub ClearValue()

        ' ADD CODE FOR ASSIGN TO CLEAR value
        txtName.Text = ""

        Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub

    ''' <summary>
    ''' Switches the panel to edit mode, showing Delete and Update and hiding the two save buttons.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)

        'AND SET ALL DROP DOWN INDEXED
        Try
            objFeature = objFeatures.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtName.Text = objFeature.Name.ToString()

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' JavaScriptStringEncode escapes quotes and backslashes in the name so they stay inside
        ' the confirm message's string literal.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Feature named " & HttpUtility.JavaScriptStringEncode(objFeature.Name) & " ?')"

    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()

        ' An empty search box returns the full list with the saved sort applied.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Reloads the stored record first so fields the form does not show keep their saved values;
    ''' only the id and name are then overwritten from the form.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                objFeature = objFeatures.GetById(Me.ViewState("IDExpr").ToString)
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

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Clearing before showing the panel drops any earlier selection, so the next save does not
    ''' carry its id.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' After the delete, the panel resets and the full list is rebound, so the removed row
    ''' disappears.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                objFeatures.DeleteFeature(Me.ViewState("IDExpr").ToString)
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
    ''' Save closes the panel, whereas btnSaveMore_Click leaves it open and cleared for the next
    ''' entry.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click

        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    Private Sub btnSaveMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form into objFeature and sets FeatureId from the selected key only when a row is
    ''' selected.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If Me.ViewState("IDExpr") IsNot Nothing Then
            objFeature.FeatureId = New Guid(Me.ViewState("IDExpr").ToString)
        End If

        objFeature.Name = txtName.Text.ToString

    End Sub

    ''' <summary>
    ''' Only TTS.TSException is sent to the error page; any other exception from Save propagates out
    ''' of the handler.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objFeatures.Save(objFeature, False, True)

        Catch ex As TTS.TSException
            'Handle Exception as your wish in try catch
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the default Guid when the list has no items. Otherwise it parses the selected item's
    ''' value, and a value that is not a GUID makes the Guid constructor throw.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim _id As Guid
        If dd.Items.Count > 0 Then
            _id = New Guid(dd.SelectedItem.Value)
        End If
        Return _id
    End Function

    ''' <summary>
    ''' Renders a fresh DataGrid of all rows, ignoring paging, search and sort, to HTML and sends it
    ''' with a Word content type. Response.End stops the rest of the page from being appended to the
    ''' file.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click    ''USE TO DOWNLOAD IN WORD FORMATE

        Dim iResponse As HttpResponse = Current.Response

        iResponse.Clear()
        iResponse.Charset = ""
        iResponse.ContentType = "application/vnd.ms-word "
        iResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                '  To Export all pages
                Dim iGrid As New DataGrid
                Try
                    iGrid.DataSource = objFeatures.GetFeatureDataTable("", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    iResponse.Redirect("ErrorPage.aspx")
                End Try

                iGrid.DataBind()
                iGrid.RenderControl(hw)

                iResponse.Write(sw.ToString())
                iResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sends the same HTML rendering as the Word export, labelled as an Excel file.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click    ''USE TO DOWNLOAD IN EXCEL FORMATE

        Dim iResponse As HttpResponse = Current.Response

        iResponse.Clear()
        iResponse.Charset = ""
        iResponse.ContentType = "application/vnd.ms-excel"
        iResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                '  To Export all pages
                Dim iGrid As New DataGrid
                Try
                    iGrid.DataSource = objFeatures.GetFeatureDataTable("", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    iResponse.Redirect("ErrorPage.aspx")
                End Try

                iGrid.DataBind()
                iGrid.RenderControl(hw)

                iResponse.Write(sw.ToString())
                iResponse.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Parses the rendered HTML with iTextSharp's HTMLWorker into an A4 document with 10-point
    ''' left, right and top margins and no bottom margin, written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click    ''USE TO DOWNLOAD IN PDF FORMATE

        Dim iResponse As HttpResponse = Current.Response

        iResponse.Clear()
        iResponse.Charset = ""
        iResponse.ContentType = "application/pdf"
        iResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                '  To Export all pages
                Dim iGrid As New DataGrid
                Try
                    iGrid.DataSource = objFeatures.GetFeatureDataTable("", "", strFieldWithoutId, Nothing)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    iResponse.Redirect("ErrorPage.aspx")
                End Try

                iGrid.DataBind()
                iGrid.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)

                PdfWriter.GetInstance(pdfDoc, iResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Close must run before Response.End so the document's final content is written to
                ' the stream.
                pdfDoc.Close()

                iResponse.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' The header row ends every column name with a comma. Each value is quoted with inner quotes
    ''' doubled, and every row ends with a trailing comma and CRLF. Example: He said "hi" is written
    ''' as "He said ""hi""",.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click   ''USE TO DOWNLOAD IN cSV FORMATE

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim iTable As New DataTable
        Dim row As DataRow
        Dim iStringBuilder As New StringBuilder()

        Try
            iTable = objFeatures.GetFeatureDataTable("", "", strFieldWithoutId, Nothing)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To iTable.Columns.Count - 1 'add table column name to csv 
            iStringBuilder.Append(iTable.Columns(k).ColumnName + ",")
        Next

        iStringBuilder.Append(vbCr & vbLf)

        For j As Integer = 0 To iTable.Rows.Count - 1
            For k As Integer = 0 To iTable.Columns.Count - 1
                iStringBuilder.Append("""" & iTable.Rows(j)(k).ToString().Replace("""", """""") & """,")
            Next
            iStringBuilder.Append(vbCr & vbLf)
        Next

        Response.Output.Write(iStringBuilder.ToString())
        Response.Flush()
        Response.End()


    End Sub

    ''' <summary>
    ''' Saves the checkbox states for the rows on the current grid page, then shows the confirmation
    ''' label.
    ''' </summary>
    Private Sub btnUpdateAssign_Click(sender As Object, e As System.EventArgs) Handles btnUpdateAssign.Click
        UpdateFeature()
        lblAssign.Visible = True
    End Sub

    ''' <summary>
    ''' True when at least one feature-account link exists for the given feature and the employee's
    ''' account.
    ''' </summary>
    Function IsMappedWithFeatureAccount(ByVal strFileIdToSearch As Guid) As Boolean
        Dim colFeature As Integer = 0
        Dim iWhereFieldNames As String()
        Dim iWhereValues As String()
        Dim iWhereType As Integer()

        colFeature = objFeatureAccounts.GetFeatureAccounts("", strFileIdToSearch.ToString, Session("ses_objEmployee").AccountId.ToString, "", "").Count

        If colFeature > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Walks only the rows the grid currently renders, which is one page, and reads each row's
    ''' feature id from its lblFeatureId label. A checked box saves a link, reusing the first
    ''' existing one if any; an unchecked box deletes an existing link; an unchecked row with no
    ''' link is left alone.
    ''' </summary>
    Private Sub UpdateFeature(Optional ByVal bIsRedirect As Boolean = False)

        Dim i As Integer = 0
        Dim strFeatureId As String = ""
        For i = 0 To Grd.Rows.Count - 1
            strFeatureId = CType(Grd.Rows(i).FindControl("lblFeatureId"), Label).Text
            Try
                colFeatureAccount = objFeatureAccounts.GetFeatureAccounts("", strFeatureId, Session("ses_objEmployee").AccountId.ToString, "", "")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            Dim bIschecked As Boolean = CType(Grd.Rows(i).FindControl("chkFeatureAccount"), CheckBox).Checked

            If colFeatureAccount.Count > 0 Then
                ' Only the first matching link is reused or deleted when several exist.
                objFeatureAccount = colFeatureAccount.Item(0)
            Else
                objFeatureAccount = New TTS.FeatureAccount
            End If

            If colFeatureAccount.Count > 0 And Not bIschecked Then
                objFeatureAccounts.DeleteFeatureAccount(objFeatureAccount.FeatureAccountId.ToString)
            ElseIf bIschecked Then
                objFeatureAccount.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                objFeatureAccount.FeatureId = New Guid(strFeatureId)
                Try

                    objFeatureAccounts.Save(objFeatureAccount, False, True)
                Catch ex As TTS.TSException
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        Next
        ' Redirect to Role.aspx happens only when a caller passes True; the assign button uses the
        ' default False.
        If bIsRedirect = True Then
            Response.Redirect("Role.aspx")
        End If
    End Sub
End Class
