' Manages the menu items of one menu group, chosen by the MenuGroupId query value, through a grid,
' an add/edit panel and export buttons. Page_Load checks the session, loads the group and sets the
' header tags. On the first request it also fills the grid and the parent-item and file
' drop-downs. Selecting a grid row copies the item into the form through SetValue and keeps its
' key in ViewState("IDExpr"); save, update and delete read that key, move form values through
' GetValuse and SaveValues, then call ClearValue and rebind the grid. Sorting and search fetch the
' DataTable again and apply a DataView, while the four export handlers query the same group with
' the id-less field list and write the result straight to the response.
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS

Public Class MenuItem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load by the preferences of the signed-in account, whose PageSize sets the
    ''' grid page size on the first request.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Holds the item being edited: SetValue and imgupdate_Click load it, GetValuse overwrites its
    ''' fields from the form, and SaveValues reassigns it after Save.
    ''' </summary>
    Dim objMenuItem As New TTS.MenuItem
    Dim objMenuItems As New MenuItems
    ''' <summary>
    ''' Loaded on every request from the query's MenuGroupId; its Name labels the headers and the
    ''' navigation links, so it must be set before LoadTag runs.
    ''' </summary>
    Dim objMenuGroup As New TTS.MenuGroup
    Dim objMenuGroups As New MenuGroups
    ''' <summary>
    ''' Group id from the query string; every query filters on it and GetValuse parses it as a Guid
    ''' for each saved item.
    ''' </summary>
    Dim strMenuGroup As String = ""

    ''' <summary>
    ''' Refilled each time the grid is loaded; it holds only the most recently fetched table.
    ''' </summary>
    Dim dt As New DataTable

    'add field that are going to show in Grid. Add the sequence no also for specifying the sequence in array.
    Dim strField() As String = {"tblMenuItem.MenuItemId" _
    , "tblMenuItem.Name" _
    , "tblMenuItem.Description" _
    , "tblMenuItem.SequenceOrder" _
    , "ISNULL((Select max(Name) from tblmenuitem as B where tblmenuitem.parentMenuItemid = b.MenuItemId),'') as ParentName" _
    , "ISNULL((Select max(FileName) from tblFile where tblMenuItem.FileId = tblFile.FileId),'') as FileName"}

    ''' <summary>
    ''' Same columns as strField minus the MenuItemId key, used by the exports. The two arrays must
    ''' be kept in step when a column is added or renamed.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblMenuItem.Name" _
     , "tblMenuItem.Description" _
     , "tblMenuItem.SequenceOrder" _
     , "ISNULL((Select max(Name) from tblmenuitem as B where tblmenuitem.parentMenuItemid = b.MenuItemId),'') as ParentName" _
     , "ISNULL((Select max(FileName) from tblFile where tblMenuItem.FileId = tblFile.FileId),'') as FileName"}

    ''' <summary>
    ''' Empty array with upper bound -1, so no extra joins are passed to the data-table queries.
    ''' </summary>
    Dim strJoin(-1) As String


    ''' <summary>
    ''' The session check and group lookup come before LoadTag because the header tags read
    ''' objMenuGroup.Name. The grid and drop-downs are filled only on the first request; the button
    ''' handlers rebind the grid themselves.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object type the user is sent to the login page and the request ends.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strMenuGroup = Request.QueryString("MenuGroupId")

        ' A missing or empty group id stops the page here with a redirect to InfoPage.aspx.
        If String.IsNullOrEmpty(strMenuGroup) Then
            Response.Write(" You are not authorize to view this page, please contact you application administrator ")
            Response.Redirect("InfoPage.aspx")
            Response.End()
        End If

        ' On failure the exception is stored under ses_objException and the user is redirected to
        ' ErrorPage.aspx; every data call on this page follows the same pattern.
        Try
            objMenuGroup = objMenuGroups.GetById(strMenuGroup)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        LoadTag()

        ' Registered on every request, postbacks included, so the client call
        ' setupResponsiveTables() runs after each page load.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Reads preferences for the AccountId of the session's employee object; this runs on every
        ' request, though PageSize is applied only on the first.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        If Not IsPostBack() Then
            Grd.PageSize = GeneralPreferences.PageSize.Size

            Dim tagNav As NavigationTag
            ' FindControl returns a plain Control, which is converted on assignment. The second
            ' link repeats the group id so it leads back to this same group.
            tagNav = Me.Page.FindControl("tagNavigation")
            tagNav.AddLink("Menu Group", "MenuGroup.aspx")
            tagNav.AddLink(objMenuGroup.Name & " - Menu Item", "MenuItem.aspx?MenuGroupId=" & strMenuGroup)

            Dim tagMenu As MenuTag
            tagMenu = Me.Page.FindControl("tagMenu")
            ' Marks the active menu entry for this page with fixed id and label text.
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Application Setup"
            tagMenu.strMenuSub = "Menu Item"

            DataGrid()
            ParentMenuItemDropDown()
            FileDropDown()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so file privileges and header texts are set each
    ''' time. It requires objMenuGroup to be loaded already.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagHeader As HeaderTag
        Dim tagStartTags As StartTags = Me.Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()
        tagHeader = Me.Page.FindControl("tagHeader")
        tagHeader.strHeader = objMenuGroup.Name & " - Menu Items"

        Dim tagFormA As FormTagA = Me.Page.FindControl("tagFormA")
        tagFormA.strHeader = objMenuGroup.Name & " - Menu Item"

        Dim tagFormC As FormTagC = Me.Page.FindControl("tagFormC")
        tagFormC.strHeader = objMenuGroup.Name & " - Menu Items"
    End Sub

    ''' <summary>
    ''' Fills ddParentMenuItem with the items of this group and inserts a &lt;None&gt; entry at
    ''' index 0, so the list is never empty after binding and the placeholder is always first.
    ''' </summary>
    Private Sub ParentMenuItemDropDown()
        Dim objParentMenuItem As New TTS.MenuItem
        Dim objParentMenuItems As New MenuItems
        Dim arlParentMenuItem As New ArrayList

        Try
            ' Only the group filter is passed here, as in the grid query, which passes strMenuGroup.
            arlParentMenuItem = objParentMenuItems.GetMenuItems("", "", "", "", 0, strMenuGroup, "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Dim objDefaultMenuItem As New TTS.MenuItem

        With objDefaultMenuItem
            ' The placeholder's key is a fixed Guid; DropDownValue passes it straight into
            ' ParentMenuItemId when <None> is chosen.
            .MenuItemId = New Guid("00000000-0000-0000-0000-000000000000")
            .Name = "<None>"
        End With

        arlParentMenuItem.Insert(0, objDefaultMenuItem)
        ddParentMenuItem.DataSource = arlParentMenuItem
        ddParentMenuItem.DataValueField = "MenuItemId"
        ddParentMenuItem.DataTextField = "Name"
        ddParentMenuItem.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the entry whose value string equals the item's ParentMenuItemId. Binding wrote the
    ''' Guids as strings, so Guid.ToString on both sides produces the same text. If no entry
    ''' matches, the selection is not changed.
    ''' </summary>
    Private Sub SetParentMenuItemDropdown()
        Dim i As Integer = 0
        ' Skipped when the item's MenuItemId equals the Guid default value.
        If Not objMenuItem.MenuItemId = Nothing Then
            For i = 0 To ddParentMenuItem.Items.Count - 1
                If objMenuItem.ParentMenuItemId.ToString = ddParentMenuItem.Items(i).Value Then
                    ddParentMenuItem.SelectedIndex = i
                    ' Stops at the first match, after binding again with the chosen index.
                    ddParentMenuItem.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Same pattern as ParentMenuItemDropDown for the files returned by GetFiles, with a
    ''' &lt;None&gt; entry inserted at index 0.
    ''' </summary>
    Private Sub FileDropDown()
        Dim objFile As New TTS.File
        Dim objFiles As New Files
        Dim arlFile As New ArrayList

        Try
            arlFile = objFiles.GetFiles(0, "FileId", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Dim objDefaultFile As New TTS.File

        With objDefaultFile
            .FileId = New Guid("00000000-0000-0000-0000-000000000000")
            .FileName = "<None>"
        End With

        arlFile.Insert(0, objDefaultFile)
        ddFile.DataSource = arlFile
        ddFile.DataValueField = "FileId"
        ddFile.DataTextField = "FileName"
        ddFile.DataBind()
    End Sub

    ''' <summary>
    ''' Mirrors SetParentMenuItemDropdown, matching ddFile values against the item's FileId.
    ''' </summary>
    Private Sub SetFileDropdown()
        Dim i As Integer = 0
        If Not objMenuItem.MenuItemId = Nothing Then
            For i = 0 To ddFile.Items.Count - 1
                If objMenuItem.FileId.ToString = ddFile.Items(i).Value Then
                    ddFile.SelectedIndex = i
                    ddFile.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the group's items with the full field list and binds them unsorted and unfiltered. It
    ''' is the refresh used after the first load and after save, update and delete.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objMenuItems.GetMenuItemDataTable("", "", "", "", 0, strMenuGroup, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()


        ' With zero rows the grid shows nothing, so the label shows the no-record text in its
        ' place.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Menu Item found)"
        End If

    End Sub

#Region "Grd"

    ''' <summary>
    ''' Rebinding through BindGrid() keeps any stored sort but drops a search filter, so the search
    ''' box is cleared to match. The edit form is reset as well.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex()
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Loads the selected row's record into the form by its DataKeys value, opens the edit panel
    ''' and stores the key in ViewState, so update and delete act on this row on later postbacks.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Sorting the same column again flips the direction, and a new column starts ascending.
    ''' Example: clicking Name stores Name with " ASC", clicking Name again gives " DESC", and then
    ''' clicking SequenceOrder resets to " ASC". The leading space lets the two values be joined
    ''' straight into DataView.Sort.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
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
    ''' Fetches the table again and returns a view sorted by the stored column and direction, or the
    ''' table's default view when no sort has been chosen.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView

        Try
            dt = objMenuItems.GetMenuItemDataTable("", "", "", "", 0, strMenuGroup, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            ' For example, "Name" & " DESC" gives the sort string "Name DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
            Return dv
        End If

        dv = dt.DefaultView
        Return dv
    End Function

    ''' <summary>
    ''' Search overload: no sort is applied, the text is matched as a substring against the text
    ''' columns and, read as a number, against SequenceOrder.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView

        Try
            dt = objMenuItems.GetMenuItemDataTable("", "", "", "", 0, strMenuGroup, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        Dim strString As String = strSearch
        ' Removes every non-digit before the number check, so "item 1a2" becomes "12". Text with
        ' no digits, or a digit run too large for Integer, makes TryParse leave intSearch at 0,
        ' and the filter then tests SequenceOrder in (0).
        Dim rgx As New System.Text.RegularExpressions.Regex("[^0-9]")
        strString = rgx.Replace(strString, "")

        Dim intSearch As Integer
        Integer.TryParse(strString, intSearch)

        ' Doubles single quotes for the filter's string literal and wraps [, ], * and % in
        ' brackets so LIKE takes them literally; for example, a%b becomes a[%]b.
        Dim strFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        ' The column names here are the aliases produced by strField, so renaming a field there
        ' changes what this filter can find.
        dv.RowFilter = "Name LIKE '%" & strFilter & "%' Or Description LIKE '%" & strFilter & "%' Or ParentName LIKE '%" & strFilter & "%' Or  FileName LIKE '%" & strFilter & "%' Or  SequenceOrder in (" & intSearch & ")"

        Return dv
    End Function


#End Region

#Region "Subs"

    ''' <summary>
    ''' Returns the form to add mode: it empties the inputs, clears both drop-down selections and
    ''' the grid selection, and drops the stored key so update and delete skip their work. Only the
    ''' save buttons stay visible.
    ''' </summary>
    Private Sub ClearValue()
        txtName.Text = ""
        txtDescription.Text = ""
        txtSequenceOrder.Text = ""
        ddParentMenuItem.SelectedIndex = -1
        ddFile.SelectedIndex = -1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads the record by id into objMenuItem, fills the form and switches to edit mode, where
    ''' only update and delete are shown. A sequence order of 0 appears as an empty box, matching
    ''' GetValuse, which saves an empty box as 0.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objMenuItem = objMenuItems.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtName.Text = objMenuItem.Name.ToString
        txtDescription.Text = objMenuItem.Description.ToString
        txtSequenceOrder.Text = IIf(objMenuItem.SequenceOrder = 0, "", objMenuItem.SequenceOrder)

        SetParentMenuItemDropdown()
        SetFileDropdown()

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The name is JavaScript-string-encoded before it goes into the confirm text, so quotes in
        ' the name cannot break the inline script.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete MenuItem named " & System.Web.HttpUtility.JavaScriptStringEncode(objMenuItem.Name) & " ?')"
    End Sub

#End Region

#Region " Buttons "
    ''' <summary>
    ''' Non-empty search text filters through BindGrid(strSearch); empty text falls back to the
    ''' sorted view. The form is reset in both cases.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()

        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("MenuGroup.aspx")
    End Sub


    ''' <summary>
    ''' Reloads the stored record first, so fields not on the form keep their saved values, then
    ''' overwrites the form fields, saves and refreshes the grid.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objMenuItem = objMenuItems.GetById(ViewState("IDExpr").ToString)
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

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes by the stored key; the browser first shows the onclick confirm set in SetValue.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objMenuItems.DeleteMenuItem(ViewState("IDExpr").ToString)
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
    ''' Saves and closes the panel after refreshing the grid. btnSaveMore_Click does the same but
    ''' leaves the panel open for the next entry.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub


    ''' <summary>
    ''' Copies the form into objMenuItem. The key is set only when a row is selected, so in add mode
    ''' objMenuItem keeps whatever MenuItemId it already holds.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objMenuItem.MenuItemId = New Guid(ViewState("IDExpr").ToString)
        End If

        objMenuItem.Name = txtName.Text.ToString
        objMenuItem.Description = txtDescription.Text.ToString
        Try
            ' An empty box saves 0; other text is converted implicitly to SequenceOrder's type,
            ' and a failed conversion goes to the error page.
            objMenuItem.SequenceOrder = IIf(txtSequenceOrder.Text = "", 0, txtSequenceOrder.Text)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        objMenuItem.MenuGroupId = New Guid(strMenuGroup)
        objMenuItem.ParentMenuItemId = DropDownValue(ddParentMenuItem)
        objMenuItem.FileId = DropDownValue(ddFile)

    End Sub
    ''' <summary>
    ''' Returns the selected item's value as a Guid. When the list has no items nothing is assigned,
    ''' so the result is the Guid default value.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Save receives a BaseRecord variable, and objMenuItem is then reassigned from that same
    ''' variable. Only TSException is caught here.
    ''' </summary>
    Private Sub SaveValues()
        Try
            Dim rwPointer As BaseRecord = objMenuItem
            objMenuItems.Save(rwPointer, False, True)
            objMenuItem = rwPointer
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region


#Region " Download Files "

    ''' <summary>
    ''' Renders the group's items through a throwaway DataGrid into HTML and sends it as a .doc
    ''' download. Response.End stops the page so no page markup follows.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objMenuItems.GetMenuItemDataTable("", "", "", "", 0, strMenuGroup, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Response.Write(sw.ToString())
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as btnWord_Click, sent with the Excel content type and a .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objMenuItems.GetMenuItemDataTable("", "", "", "", 0, strMenuGroup, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Response.Write(sw.ToString())
                Response.End()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML table, which iTextSharp's HTMLWorker parses into an A4 document with
    ''' margins of 10, 10, 10 and 0 points, written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objMenuItems.GetMenuItemDataTable("", "", "", "", 0, strMenuGroup, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As New System.IO.StringReader(sw.ToString())
                Dim pdfDoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfDoc)
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfDoc, Response.OutputStream)

                ' The writer is attached before Open, Parse fills the document, and Close finishes
                ' the PDF in the output stream before Response.End stops the request.
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()

                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV by hand: a header row of column names, then one line per row, each line
    ''' ending in CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtCSVTable As New DataTable

        Dim stringWrite As New StringBuilder
        Try
            dtCSVTable = objMenuItems.GetMenuItemDataTable("", "", "", "", 0, strMenuGroup, "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For i = 0 To dtCSVTable.Columns.Count - 1
            stringWrite.Append(dtCSVTable.Columns(i).ColumnName + ",")
        Next
        stringWrite.Append(vbCr & vbLf)

        For j = 0 To dtCSVTable.Rows.Count - 1
            For k = 0 To dtCSVTable.Columns.Count - 1
                ' Each value is put in double quotes with inner quotes doubled and followed by a
                ' comma; for example, He said "hi" is written as "He said ""hi""",.
                stringWrite.Append("""" & dtCSVTable.Rows(j)(k).ToString.Replace("""", """""") & """,")
            Next
            stringWrite.Append(vbCr & vbLf)
        Next
        Response.Output.Write(stringWrite.ToString)
        Response.Flush()
        Response.End()
    End Sub
#End Region

End Class
