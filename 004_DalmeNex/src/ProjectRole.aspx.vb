' Code-behind for a page that lists, searches, sorts, creates, edits and changes the status of
' project roles, and exports the list as Word, Excel, PDF or CSV. Page_Load checks the session and
' applies the session culture, swapping in Russian column lists and labels for ru-RU. It then sets
' up the shared user controls and, on first load only, binds the grid and the status list.
' Selecting a row loads that record into the form and keeps its key in ViewState("IDExpr"); that
' key decides whether GetValuse fills an existing role or a new one before SaveValues persists it.
' Caught fetch failures put the exception in the session and redirect to ErrorPage.aspx.
Imports TTS
Imports System.IO
Imports System.Reflection
Imports System.Linq
Imports System.Resources
Imports System.Threading
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports System.data.sqlclient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports MigraDocCore.DocumentObjectModel
Imports MigraDocCore.Rendering
Imports System.Text

Public Class ProjectRole
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load by the preferences loaded for the session account; only its PageSize
    ''' is read here.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Built fresh for each request, so on the create path the saved role starts empty; the update,
    ''' select and delete paths replace it with a loaded object first.
    ''' </summary>
    Dim objProjectRole As New TTS.ProjectRole
    Dim objProjectRoles As New ProjectRoles
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim dt As New DataTable
    ''' <summary>
    ''' Grid query columns; the first field is the key the grid exposes through DataKeys, and
    ''' StatusName is the alias that the search filter matches against.
    ''' </summary>
    Dim strField() As String = {"tblProjectRole.ProjectRoleId", "tblProjectRole.Name", "tblStatus.Name as StatusName", "tblProjectRole.LDAPRole"}
    ''' <summary>
    ''' Export column list: the same data without the key column, in the order the exported files
    ''' show it.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblProjectRole.Name", "tblProjectRole.LDAPRole", "tblStatus.Name as StatusName"}
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblProjectRole.StatusId = tblStatus.StatusId"}
    ''' <summary>
    ''' Assigned only when the culture is not en-US; each use below sits behind a culture check that
    ''' excludes en-US.
    ''' </summary>
    Dim rm As ResourceManager
    Dim ci As System.Globalization.CultureInfo
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object type the user is sent to login, and Response.End stops the rest
        ' of the page from running.
        If Session("ses_object_type") Is Nothing Then
            Response.redirect("Login.aspx")
            Response.End()
        End If
        ' Any culture other than en-US loads the resource manager and localized button texts; only
        ' ru-RU also swaps the query columns to ruName and Russian aliases, before any grid or
        ' export query uses them.
        Page.Culture = Session("ses_Language_Culture").ToString
        If Not Session("ses_Language_Culture") = "en-US" Then
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(Session("ses_Language_Culture").ToString())
            rm = New ResourceManager("BraveTra.Lang", System.Reflection.Assembly.Load("BraveTra"))
            ci = System.Threading.Thread.CurrentThread.CurrentCulture
            LoadLanguageSrting()
            If Session("ses_Language_Culture") = "ru-RU" Then
                strField = {"tblProjectRole.ProjectRoleId", "tblProjectRole.Name", "tblProjectRole.LDAPRole", "tblStatus.ruName as StatusName"}
                strFieldWithoutId = {"tblProjectRole.Name as [Имя]", "tblProjectRole.LDAPRole as [LDAP Роль]", "tblStatus.ruName as [Статус]"}
            End If
        End If
        LoadTag()
        ' Registered on every request, postbacks included, so the responsive table setup runs
        ' again after each render.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' Grid paging, navigation, menu, grid data and status list are set only on first load;
        ' later requests keep them through view state.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size

            Dim tagNavigation As UserControl = DirectCast(Page.FindControl("tagNavigation"), UserControl)
            Dim objNavigation As NavigationTag = DirectCast(tagNavigation, NavigationTag)
            With objNavigation
                If Not Session("ses_Language_Culture") = "en-US" Then
                    .AddLink(rm.GetString("ProjectRole", ci), "ProjectRole.aspx")
                Else
                    .AddLink("Project Role", "ProjectRole.aspx")
                End If

            End With
            Dim tagMenu As UserControl = DirectCast(Page.FindControl("tagMenu"), UserControl)
            Dim objMenu As MenuTag = DirectCast(tagMenu, MenuTag)
            ' Fixed menu id passed to the shared menu control.
            objMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            If Session("ses_Language_Culture") = "ru-RU" Then
                objMenu.strMenuItem = rm.GetString("OrganizationSetup", ci)
                objMenu.strMenuSub = rm.GetString("ProjectRole", ci)
                LabName.Text = "имя"
                LabStatus.Text = "Статус"
                LabLDAPRole.Text = "LDAP Роль"
            Else
                objMenu.strMenuItem = "Organization Setup"
                objMenu.strMenuSub = "Project Role"
            End If
            DataGrid()
            FillStatusRadioList()
        End If
    End Sub
    ''' <summary>
    ''' Fills button texts, tooltips and validator messages from the resources for the current
    ''' culture; it needs rm and ci set first.
    ''' </summary>
    Private Sub LoadLanguageSrting()
        imgSave.Text = rm.GetString("Save", ci)
        imgSave.ToolTip = rm.GetString("SaveRecord", ci)
        imgDelete.Text = rm.GetString("Delete", ci)
        imgDelete.ToolTip = rm.GetString("DeleteRecord", ci)
        imgupdate.Text = rm.GetString("Update", ci)
        imgupdate.ToolTip = rm.GetString("UpdateRecord", ci)

        btnAdd.Text = rm.GetString("AddNewRecord", ci)
        btnAdd.ToolTip = rm.GetString("AddNewRecord", ci)
        btnback.Text = rm.GetString("Back", ci)
        btnback.ToolTip = rm.GetString("Back", ci)
        btnCancel.Text = rm.GetString("Cancel", ci)
        btnCancel.ToolTip = rm.GetString("Cancel", ci)
        btnCSV.ToolTip = rm.GetString("ExportToCSV", ci)
        btnExcel.ToolTip = rm.GetString("ExportToExcel", ci)
        btnPDF.ToolTip = rm.GetString("ExportToPDF", ci)
        btnWord.ToolTip = rm.GetString("ExportToWord", ci)
        btnSaveMore.Text = rm.GetString("SaveAddMore", ci)
        btnSaveMore.ToolTip = rm.GetString("SaveAddMoreRecord", ci)
        btnSearch.Text = rm.GetString("Search", ci)
        btnSearch.ToolTip = rm.GetString("Search", ci)

        rfvName.Text = rm.GetString("RequiredFiled", ci)
        rfvStatusId.Text = rm.GetString("RequiredFiled", ci)
    End Sub
    ''' <summary>
    ''' Gives the shared start, header and form controls their headings, then overwrites them with
    ''' resource strings when the culture is not en-US.
    ''' </summary>
    Private Sub LoadTag()

        Dim tagStartTags As UserControl = DirectCast(Page.FindControl("tagStartTags"), UserControl)
        Dim objStartTags As StartTags = DirectCast(tagStartTags, StartTags)
        ' Applies page privileges through the start tags control on every request, before the form
        ' is shown.
        objStartTags.SetFilePrivileges()

        Dim tagHeader As UserControl = DirectCast(Page.FindControl("tagHeader"), UserControl)
        Dim objHeader As HeaderTag = DirectCast(tagHeader, HeaderTag)
        objHeader.strHeader = "Project Roles"


        Dim tagFormA As UserControl = DirectCast(Page.FindControl("tagFormA"), UserControl)
        Dim objFormA As FormTagA = DirectCast(tagFormA, FormTagA)
        objFormA.strHeader = "Project Role"


        Dim tagFormC As UserControl = DirectCast(Page.FindControl("tagFormC"), UserControl)
        Dim objFormC As FormTagC = DirectCast(tagFormC, FormTagC)
        objFormC.strHeader = "Project Roles"

        If Not Session("ses_Language_Culture") = "en-US" Then
            objHeader.strHeader = rm.GetString("ProjectRole", ci)
            objFormA.strHeader = rm.GetString("ProjectRole", ci)
            objFormC.strHeader = rm.GetString("ProjectRole", ci)
        Else
            objHeader.strHeader = "Project Roles"
            objFormA.strHeader = "Project Role"
            objFormC.strHeader = "Project Roles"
        End If
    End Sub
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim al As New ArrayList
        Try
            ' The status list is fetched once per first load; a failure redirects before the radio
            ' list is bound.
            al = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        With radStatus
            .DataSource = al
            .DataValueField = "StatusId"
            ' Only en-US and ru-RU set a display field, so any other culture keeps the list's
            ' default text binding.
            If Session("ses_Language_Culture") = "en-US" Then
                .DataTextField = "Name"
            ElseIf Session("ses_Language_Culture") = "ru-RU" Then
                .DataTextField = "ruName"
            End If
            ' Selects the first status so a new record has a status even if the user picks none.
            .SelectedIndex = 0
            .DataBind()
        End With

    End Sub
    ''' <summary>
    ''' Linear search for the radio item whose value equals the given id; if none matches, the
    ''' current selection is left unchanged.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intCount As Integer = 0
        For intCount = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(intCount).Value Then
                radStatus.SelectedIndex = intCount
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reloads all roles for the session account without sort or filter and shows a no-record
    ''' message when the table is empty.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjectRoles.GetProjectRoleDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        With Grd
            .DataSource = dt
            ' Column indexes 1 to 3 assume the grid's column 0 is not a data column and columns 1
            ' to 3 show name, LDAP role and status.
            If Session("ses_Language_Culture") = "ru-RU" Then
                Grd.Columns(1).HeaderText = "Имя"
                Grd.Columns(2).HeaderText = "LDAP Роль"
                Grd.Columns(3).HeaderText = "Статус"

            End If
            .DataBind()
        End With
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            If Session("ses_Language_Culture") = "ru-RU" Then
                lblNoRecordMessage.Text = "<br/>( Нет Запись не найдено)"
            Else
                lblNoRecordMessage.Text = "<br/>(No Record found)"
            End If
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Paging rebinds through BindGrid() without a search, so any active filter is dropped;
    ''' clearing the search box keeps the box in line with the grid.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Reapplies the Russian headers after every bind, including paging and sorting binds that do
    ''' not pass through DataGrid().
    ''' </summary>
    Private Sub Grd_DataBound(sender As Object, e As EventArgs) Handles Grd.DataBound
        If Session("ses_Language_Culture") = "ru-RU" Then
            Grd.Columns(1).HeaderText = "Имя"
            Grd.Columns(2).HeaderText = "LDAP Роль"
            Grd.Columns(3).HeaderText = "Статус"

        End If
    End Sub
    ''' <summary>
    ''' The selected row's key loads the form and is kept in ViewState so the later update or delete
    ''' postback knows which role to act on.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles Grd.RowDataBound
        If Not Session("ses_Language_Culture") = "en-US" Then
            If (e.Row.RowType = DataControlRowType.DataRow) Then
                ' Cell 4 is expected to hold the row's edit link as its first control; only its
                ' text is localized.
                Dim lnkbtnResult As LinkButton = DirectCast(e.Row.Cells(4).Controls(0), LinkButton)
                lnkbtnResult.Text = rm.GetString("Edit", ci)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clicking the same column again flips the direction; a new column starts ascending. Example:
    ''' Name, Name, Name gives Name ASC, then Name DESC, then Name ASC.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Me.ViewState("sortExprType") IsNot Nothing Then
                If Me.ViewState("sortExprType") = " DESC" Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf (Me.ViewState("sortExprType") = " ASC") Then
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
    ''' Refetches the whole table and, once a sort column has been chosen, sorts a new view with it;
    ''' otherwise the table's default view is returned unsorted.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objProjectRoles.GetProjectRoleDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Me.ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            ' The stored direction already begins with a space, so the result reads like "Name
            ' DESC".
            dv.Sort = Me.ViewState("sortExpr") & (Me.ViewState("sortExprType"))
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function
    ''' <summary>
    ''' Refetches the table and filters rows whose name or status contains the search text, ignoring
    ''' any stored sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objProjectRoles.GetProjectRoleDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView
        dv.Table = dt
        'Sort
        dv.Sort = String.Empty
        'RowFilter
        Dim strId As String = strSearch
        Dim re = New System.Text.RegularExpressions.Regex("[^0-9]")
        strId = re.Replace(strId, "")
        Dim nID As Integer
        Dim bDoSearchByID As Boolean = Int32.TryParse(strId, nID)
        ' Brackets, asterisks and percent signs are wrapped in brackets so the filter treats them
        ' as literal characters, and single quotes are doubled. Example: 50% becomes 50[%] and a'b
        ' becomes a''b.
        Dim strFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]*%]", "[$0]").Replace("'", "''")
        ' The match runs on Name and the StatusName alias; the LDAP role column is not searched.
        dv.RowFilter = "Name LIKE '%" & strFilter & "%' " & _
            "Or StatusName LIKE '%" & strFilter & "%'"

        Return dv
    End Function
    ''' <summary>
    ''' Resets the form to add mode and forgets the selected key, so the next save creates a role
    ''' instead of editing one.
    ''' </summary>
    Private Sub ClearValue()
        txtLDAPRole.Text = ""
        txtName.Text = ""
        ' Selects the status at index 1, so at least two status items must be bound for this call
        ' to succeed.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub
    ''' <summary>
    ''' Loads one role by id into the form and switches the buttons to edit mode (update and delete
    ''' shown, save hidden).
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProjectRole = objProjectRoles.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtLDAPRole.Text = objProjectRole.LDAPRole.ToString
        txtName.Text = objProjectRole.Name.ToString
        SetValuesStatus(objProjectRole.StatusId.ToString())
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        If Session("ses_Language_Culture") = "ru-RU" Then
            ' The role name is JavaScript-encoded before it goes into the confirm text, so quotes
            ' in a name cannot break the quoted string.
            imgDelete.Attributes("onclick") = "javascript:return confirm('" + ("Удалить роль проекта имени ") + System.Web.HttpUtility.JavaScriptStringEncode(objProjectRole.Name) + " ?')"
        Else
            imgDelete.Attributes("onclick") = "javascript:return confirm('" + ("Delete Project Role named ") + System.Web.HttpUtility.JavaScriptStringEncode(objProjectRole.Name) + " ?')"
        End If
    End Sub
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty box shows all rows with the stored sort; any text runs the filtered search
        ' instead.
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
    ''' The role is reloaded from storage first so that fields the form does not show keep their
    ''' stored values when GetValuse overlays the edited ones.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objProjectRole = objProjectRoles.GetById(ViewState("IDExpr").ToString)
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
    ''' Removal is done by setting the role's status to a fixed status id and saving it, not by
    ''' deleting the row.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objProjectRole = objProjectRoles.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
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
    ''' Creates a role when no row is selected, then hides the form and reloads the grid.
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
    ''' Like save, but the form stays open and empty for the next entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub
    ''' <summary>
    ''' Chooses edit or create from ViewState("IDExpr"), not from the parameter. Both paths then
    ''' copy the account id, LDAP role and name from the session and form.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objProjectRole.ProjectRoleId = New Guid(ViewState("IDExpr").ToString)
            ' A changed status goes through SetStatusGUID, which returns a role object that
            ' replaces the current one; the modification fields are then set on that returned
            ' object.
            If Not objProjectRole.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objProjectRole = objProjectRoles.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Times are the server's current time converted into the employee's configured time
            ' zone, so stored dates follow the user's zone.
            objProjectRole.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectRole.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objProjectRole.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProjectRole.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectRole.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objProjectRole.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objProjectRole.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objProjectRole.LDAPRole = txtLDAPRole.Text.ToString
        objProjectRole.Name = txtName.Text.ToString
    End Sub
    Private Sub SaveValues()
        Try
            ' Only TSException is caught here; any other exception from Save is left to propagate.
            objProjectRoles.Save(objProjectRole, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Sends the role list as an HTML table with a Word content type; the key column is left out by
    ''' using the export field list.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        ' UTF-16 encoding plus its byte order mark written first lets the receiving application
        ' detect the encoding of the Cyrillic headers and values.
        response.ContentEncoding = System.Text.Encoding.Unicode
        response.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())

        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim Grid As New DataGrid
                'Get the DataTable 
                Try
                    Grid.DataSource = objProjectRoles.GetProjectRoleDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                Grid.DataBind()
                Grid.RenderControl(hw)

                response.Write(sw.ToString())
                ' Ending the response stops the page's own markup from being appended to the
                ' downloaded file.
                response.[End]()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Same HTML table approach as the Word export, with an Excel content type and file name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        response.ContentEncoding = System.Text.Encoding.Unicode
        response.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())

        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim Grid As New DataGrid
                'Get the DataTable 
                Try
                    Grid.DataSource = objProjectRoles.GetProjectRoleDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                Grid.DataBind()
                Grid.RenderControl(hw)

                response.Write(sw.ToString())
                response.[End]()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds a document from the export table through PDFform, renders it to PDF in memory and
    ''' writes the bytes as a download; this fetch has no error redirect.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        response.ContentEncoding = System.Text.Encoding.Unicode
        Dim document As MigraDocCore.DocumentObjectModel.Document
        Dim pdfFormObj As New PDFform(objProjectRoles.GetProjectRoleDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin))
        document = pdfFormObj.CreateDocument()
        document.UseCmykColor = True
        Dim pdfRenderer As PdfDocumentRenderer = New PdfDocumentRenderer(True) With {
            .Document = document
        }
        pdfRenderer.RenderDocument()
        Dim stream As MemoryStream = New MemoryStream()
        pdfRenderer.PdfDocument.Save(stream, False)
        'Send the Rendred PDF file to client browser
        response.BinaryWrite(stream.ToArray())
        response.[End]()
    End Sub
    ''' <summary>
    ''' Every value, including the last in a row, is followed by a comma. Values are quoted, with
    ''' quotes doubled. For example, the header row reads Name,LDAPRole,StatusName, with
    ''' a trailing comma.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Response.ContentEncoding = System.Text.Encoding.Unicode
        Response.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())
        ' Local table holding the export columns; it hides the page-level dt, so the grid data is
        ' not touched.
        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Try
            dt = objProjectRoles.GetProjectRoleDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Header names come from the query aliases, so under ru-RU the header row is in Russian.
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
        ' The text is written after the byte order mark and flushed before Response.End finishes
        ' the request.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub
End Class
