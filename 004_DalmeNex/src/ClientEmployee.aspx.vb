' Runs a web page that lists the client employees of the signed-in account in a grid and lets the
' user add, edit, soft-delete, search, sort, page and export them. Page_Load sets the culture and
' labels, then on first load fills the grid and the prefix, client, time-zone and status lists;
' later postbacks reuse those controls. Selecting a row loads the record into the form and stores
' its key in ViewState("IDExpr"), which switches the form to edit mode and is what update and
' delete read. Save paths run GetValuse, then SaveValues, then, for new records,
' SaveClientEmployeeRole, all sharing the objClientEmployee field. The ru-RU culture swaps SQL
' column aliases and on-screen texts throughout.
Option Explicit On

Imports TTS
Imports Encryption
Imports System
Imports System.IO
Imports System.Web.UI
Imports System.Text
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Public Class ClientEmployee
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Preferences for the signed-in account. Page_Load replaces this on every request; only the
    ''' first load reads the grid's page size from it.
    ''' </summary>
    Private GeneralPreferences As New GeneralPreferences
    Private GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' The record being created or edited. SetValue, imgupdate_Click and imgDelete_Click load it,
    ''' GetValuse fills it, and SaveValues replaces it with what Save returns, so the order of calls
    ''' in each handler decides which object gets saved.
    ''' </summary>
    Private objClientEmployee As New TTS.ClientEmployee
    Private objClientEmployees As New ClientEmployees
    Private Encryption As New RijndaelEnhancedEncryptionForPassword
    ''' <summary>
    ''' Passed as the third argument of TTS.Utilities.GetStatus when the status list is filled;
    ''' nothing in the page changes it.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Holds the last table fetched by DataGrid or BindGrid. Each of those calls refetches it, so
    ''' no code relies on its contents between requests.
    ''' </summary>
    Private dt As New DataTable

    ''' <summary>
    ''' Filled by SaveClientEmployeeRole and saved through objClientEmployeeRoles, which
    ''' imgDelete_Click also uses to remove the role.
    ''' </summary>
    Private objClientEmployeeRole As New ClientEmployeeRole
    Private objClientEmployeeRoles As New ClientEmployeeRoles

    ''' <summary>
    ''' Columns for the on-screen grid. The aliases EmailAddress and StatusName are the names the
    ''' search RowFilter in BindGrid(strSearch) refers to, so renaming them breaks search.
    ''' </summary>
    Private strField() As String = {"tblClientEmployee.ClientEmployeeId", "tblClientEmployee.FirstName", "tblClientEmployee.LastName", "tblClientEmployee.LoginId as EmailAddress", _
                                    "tblClient.ClientName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The same columns without the id. Only the four exports use this list, so the key does not
    ''' appear in downloaded files.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblClientEmployee.FirstName", "tblClientEmployee.LastName", "tblClientEmployee.LoginId as EmailAddress", _
                                    "tblClient.ClientName", "tblStatus.Name as StatusName"}

    ''' <summary>
    ''' LEFT OUTER joins keep employees whose client or status row is missing; for those employees
    ''' ClientName or StatusName comes back null instead of the row being dropped.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblClient on tblClientEmployee.ClientId = tblClient.ClientId", _
                                    " LEFT OUTER JOIN tblStatus on tblClientEmployee.StatusId = tblStatus.StatusId"}

    ''' <summary>
    ''' rm and ci are only assigned when the session culture is not en-US, so every use of them sits
    ''' behind the same culture check.
    ''' </summary>
    Private rm As System.Resources.ResourceManager
    Private ci As System.Globalization.CultureInfo

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A request without a logged-in session object is sent to the login page before any other
        ' session value is read.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If


        Me.Page.Culture = Session("ses_Language_Culture").ToString
        ' Order matters here: rm and ci must be set before LoadLanguageSrting and LoadTag, because
        ' both read them for non-English cultures.
        If Session("ses_Language_Culture") <> "en-US" Then
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(Session("ses_Language_Culture").ToString)
            rm = New System.Resources.ResourceManager("BraveTra.Lang", System.Reflection.Assembly.Load("BraveTra"))
            ci = System.Threading.Thread.CurrentThread.CurrentCulture
            LoadLanguageSrting()

            ' For ru-RU the grid query keeps the English aliases EmailAddress and StatusName, so
            ' search filtering still finds its columns, but takes status names from ruName. The
            ' export list uses Russian aliases instead, and these become the column headings of
            ' the downloaded files.
            If Session("ses_Language_Culture") = "ru-RU" Then

                strField = {"tblClientEmployee.ClientEmployeeId", "tblClientEmployee.FirstName", "tblClientEmployee.LastName", "tblClientEmployee.LoginId as EmailAddress", _
                                    "tblClient.ClientName", "tblStatus.ruName as StatusName"}
                strFieldWithoutId = {"tblClientEmployee.FirstName as [имя]", "tblClientEmployee.LastName as [Фамилия]", "tblClientEmployee.LoginId as [Войти]", _
                                    "tblClient.ClientName as [Имя Клиента]", "tblStatus.ruName as [Статус]"}
            End If

        End If

        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = CType(GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString), GeneralPreferences)

        ' The lists and the grid are bound only on the first request. On postbacks their items and
        ' selections come back from view state, and rebinding here would wipe the user's choices.
        If IsPostBack = False Then

            Grd.PageSize = GeneralPreferences.PageSize.Size

            Dim tagNavigation As NavigationTag
            ' The navigation and menu are user controls found by id and cast. A missing control,
            ' or one of another type, makes the cast or the member access below fail.
            Dim NavigationTagUC As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
            tagNavigation = CType(NavigationTagUC, NavigationTag)

            With tagNavigation

                If Session("ses_Language_Culture") <> "en-US" Then
                    .AddLink(rm.GetString("ClientEmployee", ci), "ClientEmployee.aspx")
                Else
                    .AddLink("Client Employee", "ClientEmployee.aspx")
                End If

            End With

            Dim tagMenu As MenuTag
            Dim MenuTagUC As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            tagMenu = CType(MenuTagUC, MenuTag)
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            If Session("ses_Language_Culture") = "ru-RU" Then
                tagMenu.strMenuItem = rm.GetString("OrganizationSetup", ci)
                tagMenu.strMenuSub = rm.GetString("ClientEmployee", ci)
                LabPrefix.Text = "префикс"
                LabeFirstName.Text = "Имя"
                LabMiddleInitial.Text = "Второй Инициал"
                LabLastName.Text = "фамилия"
                LabStatus.Text = "Статус"
                LabClient.Text = "клиент"
                LabTimesZone.Text = "Время зоны"
                LabLoginEmailAddress.Text = "Войти"
                LabPassword.Text = "пароль"
                LabReenterpassword.Text = "Повторно введите пароль"
            Else
                tagMenu.strMenuItem = "Organization Setup"
                tagMenu.strMenuSub = "Client Employee"
            End If

            DataGrid()
            FillStatusRadioList()
            PrefixDropDown()
            ClientDropDown()
            TimesZoneDropDown()

        End If

    End Sub


    ''' <summary>
    ''' Sets button texts, tooltips and validator messages from the resource manager. Page_Load
    ''' calls it only for non-English cultures, after rm and ci are set.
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

        rfvPrefix.Text = rm.GetString("RequiredFiled", ci)
        rfvFirstName.Text = rm.GetString("RequiredFiled", ci)
        rfvLastName.Text = rm.GetString("RequiredFiled", ci)
        rfvStatusId.Text = rm.GetString("RequiredFiled", ci)
        rfvClient.Text = rm.GetString("RequiredFiled", ci)
        rfvLoginId.Text = rm.GetString("RequiredFiled", ci)
        rfvPassword.Text = rm.GetString("RequiredFiled", ci)
        rfvRePassword.Text = rm.GetString("RequiredFiled", ci)
        revPassword.Text = rm.GetString("PasswordLenght", ci)
        txtRePassword.ToolTip = rm.GetString("PasswordToolTip", ci)
        valComparePassword.Text = rm.GetString("PasswordFieldMatch", ci)


    End Sub
    ''' <summary>
    ''' Always sets privileges on the start-tags control, then sets the three headers: resource
    ''' strings for non-English cultures, fixed English texts otherwise. The branch at the end
    ''' overwrites the English values assigned to the form headers first.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagHeader As HeaderTag

        Dim StartTagsUC As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        Dim tagStartTags As StartTags
        tagStartTags = CType(StartTagsUC, StartTags)
        tagStartTags.SetFilePrivileges()

        Dim HeaderTagUC As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        tagHeader = CType(HeaderTagUC, HeaderTag)


        Dim FormUC As UserControl = CType(Page.FindControl("tagFormA"), UserControl)
        Dim tagFormA As FormTagA
        tagFormA = CType(FormUC, FormTagA)
        tagFormA.strHeader = "Client Employee"


        Dim FormCUC As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
        Dim tagFormC As FormTagC
        tagFormC = CType(FormCUC, FormTagC)
        tagFormC.strHeader = "Client Employees"

        If Session("ses_Language_Culture") <> "en-US" Then
            tagHeader.strHeader = rm.GetString("ClientEmployee", ci)
            tagFormA.strHeader = rm.GetString("ClientEmployee", ci)
            tagFormC.strHeader = rm.GetString("ClientEmployee", ci)
        Else
            tagHeader.strHeader = "Client Employees"
            tagFormA.strHeader = "Client Employee"
            tagFormC.strHeader = "Client Employees"
        End If


    End Sub

    ''' <summary>
    ''' Sorting, paging and search rebind through BindGrid, not DataGrid, and only DataGrid sets the
    ''' Russian headers before binding. This handler reapplies them after every bind, so they also
    ''' survive those paths.
    ''' </summary>
    Private Sub Grd_DataBound(ByVal sender As Object, ByVal e As EventArgs) Handles Grd.DataBound
        If Session("ses_Language_Culture") = "ru-RU" Then

            Grd.Columns(1).HeaderText = "имя"
            Grd.Columns(2).HeaderText = "Фамилия"
            Grd.Columns(3).HeaderText = "Войти"
            Grd.Columns(4).HeaderText = "Имя Клиента"
            Grd.Columns(5).HeaderText = "Статус"
        End If
    End Sub
    Private Sub Grd_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles Grd.RowDataBound
        If Session("ses_Language_Culture") <> "en-US" Then

            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Assumes that column 6 holds the row's link button as its first control.
                ' Reordering the grid columns changes which cell this reaches.
                Dim EditLink As LinkButton = DirectCast(e.Row.Cells(6).Controls(0), LinkButton)
                EditLink.Text = rm.GetString("Edit", ci)
            End If
        End If


    End Sub


    ''' <summary>
    ''' Binds the status radio list. Only en-US and ru-RU choose a text column. On a load failure
    ''' the exception is stored in session and the user is redirected to the error page, as in the
    ''' other loaders.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arrGetStatus As New ArrayList

        Try
            arrGetStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = arrGetStatus
        radStatus.DataValueField = "StatusId"
        If Session("ses_Language_Culture") = "en-US" Then
            radStatus.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            radStatus.DataTextField = "ruName"
        End If
        ' The first item starts selected, whereas ClearValue later selects the second item.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Selects the radio item whose value equals the given id text. When no item matches, the
    ''' previous selection stays.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub PrefixDropDown()
        Dim objPrefix As New Prefix
        Dim objPrefixs As New Prefixs
        Dim arrGetPrefixs As New ArrayList

        Try
            arrGetPrefixs = objPrefixs.GetPrefixs("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddPrefix.DataSource = arrGetPrefixs
        ddPrefix.DataValueField = "PrefixId"

        If Session("ses_Language_Culture") = "en-US" Then
            ddPrefix.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddPrefix.DataTextField = "ruName"
        End If
        ddPrefix.DataBind()
    End Sub

    ''' <summary>
    ''' Acts only when a record is loaded (non-empty id). It compares Guid.ToString, which gives the
    ''' lowercase hyphenated form, with each item value as plain strings, so an item value stored in
    ''' another letter case would not match.
    ''' </summary>
    Private Sub SetPrefixDropdown()
        If objClientEmployee.ClientEmployeeId <> System.Guid.Empty Then
            Dim i As Integer = 0
            For i = 0 To ddPrefix.Items.Count - 1
                If objClientEmployee.PrefixId.ToString = ddPrefix.Items(i).Value Then
                    ddPrefix.SelectedIndex = i
                    ddPrefix.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The client list is limited to the signed-in account's AccountId. Every other filter argument
    ''' is left blank, zero or at the placeholder date.
    ''' </summary>
    Private Sub ClientDropDown()
        Dim objClient As New TTS.Client
        Dim objClients As New Clients
        Dim arrGetClients As New ArrayList

        Try
            arrGetClients = objClients.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0D, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddClient.DataSource = arrGetClients
        ddClient.DataValueField = "ClientId"
        ddClient.DataTextField = "ClientName"
        ddClient.DataBind()
    End Sub

    Private Sub SetClientDropdown()
        If objClientEmployee.ClientEmployeeId <> System.Guid.Empty Then
            Dim i As Integer = 0
            For i = 0 To ddClient.Items.Count - 1
                If objClientEmployee.ClientId.ToString = ddClient.Items(i).Value Then
                    ddClient.SelectedIndex = i
                    ddClient.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Time zones are fetched unfiltered. Item values are TimeZoneId, so DropDownValue can turn the
    ''' selection into a Guid.
    ''' </summary>
    Private Sub TimesZoneDropDown()
        Dim objTimesZone As New TTS.TimeZone
        Dim objTimesZones As New TimeZones
        Dim arrGetTimesZones As New ArrayList

        Try
            arrGetTimesZones = objTimesZones.GetTimeZones("", "", 0, 0)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTimesZone.DataSource = arrGetTimesZones
        ddTimesZone.DataValueField = "TimeZoneId"
        If Session("ses_Language_Culture") = "en-US" Then
            ddTimesZone.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddTimesZone.DataTextField = "ruName"
        End If
        ddTimesZone.DataBind()
    End Sub

    ''' <summary>
    ''' Uses the same matching rule as SetPrefixDropdown, against the employee's TimesZoneId.
    ''' </summary>
    Private Sub SetTimesZoneDropdown()

        If objClientEmployee.ClientEmployeeId <> System.Guid.Empty Then
            Dim i As Integer = 0
            For i = 0 To ddTimesZone.Items.Count - 1
                If objClientEmployee.TimesZoneId.ToString = ddTimesZone.Items(i).Value Then
                    ddTimesZone.SelectedIndex = i
                    ddTimesZone.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Full refresh used on first load and after saves. It refetches all rows for the account,
    ''' ignores any stored sort, binds the grid, and shows a no-record message when the table is
    ''' empty.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objClientEmployees.GetClientEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt

        If Session("ses_Language_Culture") = "ru-RU" Then

            Grd.Columns(1).HeaderText = "имя"
            Grd.Columns(2).HeaderText = "Фамилия"
            Grd.Columns(3).HeaderText = "Войти"
            Grd.Columns(4).HeaderText = "Имя Клиента"
            Grd.Columns(5).HeaderText = "Статус"
        End If
        Grd.DataBind()

        ' Rows.Count is never negative, so this branch covers exactly the empty table.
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
    ''' Paging refetches through BindGrid(), which keeps the stored sort but applies no search
    ''' filter. The search box is cleared so it matches the rows shown, and any open edit is reset.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The grid's data key for the chosen row is the record id. Storing it in ViewState("IDExpr")
    ''' is what later tells GetValuse, update and delete that a record is being edited.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Toggles the direction only when the same column is clicked again; a new column always starts
    ''' ascending. Example: FirstName gives "FirstName ASC", FirstName again gives "FirstName DESC",
    ''' then LastName gives "LastName ASC".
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
            ' The stored values carry a leading space because BindGrid appends them directly to
            ' the column name.
            ViewState("sortExprType") = " ASC"
        End If

        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Refetches the table and wraps it in a view sorted by the stored expression. When no sort has
    ''' been chosen it returns the table's default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvView As New DataView

        Try
            dt = objClientEmployees.GetClientEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then
            dvView = New DataView
            dvView.Table = dt
            dvView.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dvView = dt.DefaultView
        End If
        Return dvView
    End Function


    ''' <summary>
    ''' Search variant. It fetches the same rows and filters them in memory with LIKE across the
    ''' five aliased columns. Its view has no sort, so a search result ignores the stored sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvView As New DataView
        Try
            dt = objClientEmployees.GetClientEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


        dvView = New DataView
        dvView.Table = dt
        dvView.Sort = String.Empty

        Dim strPhone As String = strSearch
        Dim rgx As Regex = New Regex("[^0-9]")
        strPhone = rgx.Replace(strPhone, "")

        Dim intPhone As Integer
        Int32.TryParse(strPhone, intPhone)

        ' Wrapping [, ], * and % in brackets makes the DataView LIKE treat them as literal
        ' characters. Doubling single quotes keeps the text inside the quoted pattern. Example:
        ' 50% becomes 50[%] and O'Neil becomes O''Neil.
        Dim strFilter As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        dvView.RowFilter = "FirstName LIKE '%" & strFilter & "%' Or LastName LIKE '%" & strFilter & "%' Or EmailAddress LIKE '%" & strFilter & "%' Or ClientName LIKE '%" & strFilter & "%'  Or StatusName LIKE '%" & strFilter & "%'"

        Return dvView
    End Function

    ''' <summary>
    ''' Resets the form to new-record mode. It clears the inputs, sets the time zone to the
    ''' account's, drops the stored id so GetValuse takes its create branch, and re-enables the
    ''' login and password fields and their validators.
    ''' </summary>
    Private Sub ClearValue()
        ddPrefix.SelectedIndex = -1
        txtFirstName.Text = ""
        txtMiddleInitial.Text = ""
        txtLastName.Text = ""
        ddClient.SelectedIndex = -1
        ' ListControl throws when SelectedValue is set to a value missing from its loaded items,
        ' so the account's time zone must be in the list.
        ddTimesZone.SelectedValue = Session("ses_objEmployee").Account.TimeZoneId.ToString
        txtLoginId.Text = ""
        txtPassword.Text = ""
        ' New records get the second status item, unlike the first item chosen when the list is
        ' filled.
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
        txtLoginId.Enabled = True
        txtPassword.Enabled = True
        txtRePassword.Enabled = True
        rfvPassword.Enabled = True
        rfvRePassword.Enabled = True
        valComparePassword.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads the record by id into objClientEmployee and copies it into the form. It then switches
    ''' to edit mode: only update and delete show, and the login and password fields and validators
    ''' are disabled, since edits never change them.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objClientEmployee = CType(objClientEmployees.GetById(strID), TTS.ClientEmployee)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        SetPrefixDropdown()
        txtFirstName.Text = objClientEmployee.FirstName.ToString
        txtMiddleInitial.Text = objClientEmployee.MiddleInitial.ToString
        txtLastName.Text = objClientEmployee.LastName.ToString
        SetClientDropdown()
        SetTimesZoneDropdown()
        txtLoginId.Text = objClientEmployee.LoginId.ToString

        SetValuesStatus(objClientEmployee.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        txtLoginId.Enabled = False
        txtPassword.Enabled = False
        txtRePassword.Enabled = False
        rfvPassword.Enabled = False
        rfvRePassword.Enabled = False
        valComparePassword.Enabled = False

        If Session("ses_Language_Culture") = "ru-RU" Then
            ' The names pass through JavaScriptStringEncode, so quotes or backslashes in them
            ' cannot end the confirm string early.
            imgDelete.Attributes("onclick") = "javascript:return confirm('Удалить клиент сотрудник имени " & HttpUtility.JavaScriptStringEncode(objClientEmployee.FirstName) & " " & HttpUtility.JavaScriptStringEncode(objClientEmployee.LastName) & " ?')"
        Else
            imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ClientEmployee named " & HttpUtility.JavaScriptStringEncode(objClientEmployee.FirstName) & " " & HttpUtility.JavaScriptStringEncode(objClientEmployee.LastName) & " ?')"
        End If
    End Sub

    ''' <summary>
    ''' Empty text restores the unfiltered, sorted view; any other text goes through the filtered
    ''' BindGrid. Either way the edit form is reset.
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
    ''' Does nothing when no row is selected. Otherwise it reloads the stored record first, so
    ''' GetValuse compares the chosen status against the saved one and keeps the fields the form
    ''' does not show. It then saves and refreshes the grid.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objClientEmployee = CType(objClientEmployees.GetById(ViewState("IDExpr").ToString), TTS.ClientEmployee)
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
    ''' Soft delete, only with a selected row. The record is moved to a fixed status id, and the
    ''' role granted by SaveClientEmployeeRole (the same role id) is removed. The returned object is
    ''' then saved again before the grid refreshes.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objClientEmployee = CType(objClientEmployees.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439"), TTS.ClientEmployee)
                objClientEmployeeRoles.DeleteClientEmployeeRole(objClientEmployee.ClientEmployeeId.ToString, "aaa2552d-ac40-45a1-be0c-0a4afec8ceda")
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
    ''' New-record path. SaveValues must run before SaveClientEmployeeRole, because the role takes
    ''' its ClientEmployeeId from the object that Save returns. The form then closes.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        SaveClientEmployeeRole()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Same steps as imgSave_Click, but the form stays open and reset for the next entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        SaveClientEmployeeRole()
        ClearValue()
        DataGrid()
    End Sub


    ''' <summary>
    ''' Copies form values into objClientEmployee. With a stored id it updates the loaded record;
    ''' otherwise it fills the creation fields of a new one. The assignments after the If apply in
    ''' both cases.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If ViewState("IDExpr") IsNot Nothing Then
            objClientEmployee.ClientEmployeeId = New Guid(ViewState("IDExpr").ToString)
            ' A status change goes through SetStatusGUID. Its returned object replaces
            ' objClientEmployee before the remaining fields are written onto it.
            If (objClientEmployee.StatusId <> New Guid(radStatus.SelectedItem.Value)) Then
                objClientEmployee = CType(objClientEmployees.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value), TTS.ClientEmployee)
            End If
            ' Now is server-local time, converted into the time zone whose id the signed-in
            ' employee holds. An unknown id makes FindSystemTimeZoneById throw.
            objClientEmployee.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objClientEmployee.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objClientEmployee.StatusId = New Guid(radStatus.SelectedItem.Value)
            objClientEmployee.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objClientEmployee.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objClientEmployee.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objClientEmployee.LoginId = txtLoginId.Text.ToString
            ' The password is stored only in encrypted form, and the login id doubles as the email
            ' address.
            objClientEmployee.Password = Encryption.PerformEncryption(txtPassword.Text.ToString)
            objClientEmployee.EmailAddress = txtLoginId.Text.ToString
            objClientEmployee.Color = "teal"

        End If
        objClientEmployee.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objClientEmployee.PrefixId = DropDownValue(ddPrefix)
        objClientEmployee.FirstName = txtFirstName.Text.ToString
        objClientEmployee.MiddleInitial = txtMiddleInitial.Text.ToString
        objClientEmployee.LastName = txtLastName.Text.ToString
        objClientEmployee.ClientId = DropDownValue(ddClient)
        objClientEmployee.TimesZoneId = DropDownValue(ddTimesZone)

    End Sub

    ''' <summary>
    ''' Saves objClientEmployee and keeps the returned object. Only TTS.TSException is routed to the
    ''' error page; other exceptions leave this method.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objClientEmployee = CType(objClientEmployees.Save(objClientEmployee, True, True), TTS.ClientEmployee)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Turns the selected value into a Guid. With no items the function reaches its end without
    ''' Return, so VB yields Guid.Empty. A value that is not a Guid makes the Guid constructor
    ''' throw.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Renders all rows for the account, without the id column, as an HTML table served as a Word
    ''' download. The UTF-16 preamble written first lets the file be read as Unicode. Response.End
    ''' stops the page, so no other markup follows.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        objResponse.ContentEncoding = System.Text.Encoding.Unicode
        objResponse.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim gv As New DataGrid
                Try
                    gv.DataSource = objClientEmployees.GetClientEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                gv.DataBind()
                gv.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Works like the Word export, with an Excel content type and file name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        objResponse.ContentEncoding = System.Text.Encoding.Unicode
        objResponse.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim gv As New DataGrid
                Try
                    gv.DataSource = objClientEmployees.GetClientEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                gv.DataBind()
                gv.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a document from the export table through PDFform, renders it with Unicode enabled
    ''' into a memory stream, and sends the resulting bytes as a PDF download.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        objResponse.ContentEncoding = System.Text.Encoding.Unicode
        Dim objPDF As PDFform = New PDFform(objClientEmployees.GetClientEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin))
        Dim doc As MigraDocCore.DocumentObjectModel.Document = objPDF.CreateDocument()
        doc.UseCmykColor = True

        Const unicode As Boolean = True


        Dim pdfRenderer As MigraDocCore.Rendering.PdfDocumentRenderer = New MigraDocCore.Rendering.PdfDocumentRenderer(unicode)
        pdfRenderer.Document = doc
        pdfRenderer.RenderDocument()

        Dim stream As MemoryStream = New MemoryStream()
        pdfRenderer.PdfDocument.Save(stream, False)

        objResponse.BinaryWrite(stream.ToArray())
        objResponse.[End]()
    End Sub

    ''' <summary>
    ''' Writes a CSV file sent as UTF-16 with its preamble. It has a header line of column names,
    ''' then one line per row with quoted values, and every line ends in CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Response.ContentEncoding = System.Text.Encoding.Unicode
        Response.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())

        Dim gv As New DataTable
        Dim sb As New StringBuilder()
        Try
            gv = objClientEmployees.GetClientEmployeeDataTable(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Column names are written unquoted, each followed by a comma.
        For k As Integer = 0 To gv.Columns.Count - 1
            'add separator
            sb.Append(gv.Columns(k).ColumnName + ","c)
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To gv.Rows.Count - 1
            ' Every field, the last one included, is followed by a comma. Values are written
            ' in quotes, with embedded quotes doubled.
            For k As Integer = 0 To gv.Columns.Count - 1
                'add separator
                sb.Append(CsvField(gv.Rows(i)(k).ToString()) + ","c)
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Wraps a value in double quotes and doubles any quote inside it. Example: He said "hi"
    ''' becomes "He said ""hi""".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        Return """" & strValue.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Grants a fixed role to the just-saved employee in the same account. It must run after
    ''' SaveValues so that ClientEmployeeId is set. imgDelete_Click removes this same role id.
    ''' </summary>
    Private Sub SaveClientEmployeeRole()
        objClientEmployeeRole.AccountId = objClientEmployee.AccountId
        objClientEmployeeRole.ClientEmployeeId = objClientEmployee.ClientEmployeeId
        objClientEmployeeRole.RoleId = New Guid("aaa2552d-ac40-45a1-be0c-0a4afec8ceda")
        Try
            objClientEmployeeRoles.Save(objClientEmployeeRole, False, True)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

End Class
