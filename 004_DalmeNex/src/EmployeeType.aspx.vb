' Implements an employee-type maintenance page: a grid lists the account's employee types with
' their vendor flag and status, and a form panel adds, edits or retires one record. Every data
' read goes through GetEmployeeTypeDataTable with the column arrays and join declared below, and
' writes go through GetValuse to copy the form into objEmployeeType and then SaveValues to persist
' it. The selected record's id is carried between postbacks in ViewState("IDExpr"), and the
' current sort in ViewState("sortExpr") and ViewState("sortExprType"). Page_Load must run first on
' each request because it sets the culture, the ResourceManager and the localized column lists
' that later handlers rely on. Export buttons write the whole list as Word, Excel, PDF or CSV and
' end the response.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Data
Imports TTS
Imports System.Drawing
Imports MigraDocCore.DocumentObjectModel
Imports MigraDocCore.DocumentObjectModel.Tables
Imports MigraDocCore.Rendering
Imports MigraDocCore.DocumentObjectModel.Styles
Imports System.Resources
Imports System.Globalization
Imports System.Threading

Public Class EmployeeType
    Inherits System.Web.UI.Page

    Private GeneralPreferences As New GeneralPreferences
    Private GeneralPreferencess As New GeneralPreferencess
    Private objEmployeeType As New TTS.EmployeeType
    Private objEmployeeTypes As New TTS.EmployeeTypes
    ''' <summary>
    ''' Passed unchanged to Utilities.GetStatus when the status radio list is built.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True

    Dim dt As New DataTable
    ''' <summary>
    ''' Grid query columns: the id comes first so the grid can key rows by it, and the SQL iif turns
    ''' the numeric vendor flag into the text Yes or No before it reaches the page.
    ''' </summary>
    Dim strField() As String = {"tblEmployeeType.EmployeeTypeId", "tblEmployeeType.Name", "iif( tblEmployeeType.IsVendor=1 ,'Yes', 'No') as IsVendor", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Export query columns: the same as strField minus the id, so exported files carry only the
    ''' visible fields and, under ru-RU, take their headers from the aliases assigned in Page_Load.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblEmployeeType.Name", "iif( tblEmployeeType.IsVendor=1 ,'Yes', 'No') as IsVendor", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The outer join keeps employee types whose StatusId has no match in tblStatus; for those rows
    ''' StatusName comes back null instead of the row being dropped.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblEmployeeType.StatusId = tblStatus.StatusId"}

    ''' <summary>
    ''' Created only when the session culture is not en-US, so every rm.GetString call below sits
    ''' behind the same culture test.
    ''' </summary>
    Dim rm As ResourceManager
    Dim ci As CultureInfo

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session object means no login, so the request is sent to the login page and
        ' ended before any session value is read.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on every request, postbacks included, because the culture, rm and the localized
        ' column lists are per-request state that is not kept between postbacks.
        Page.Culture = Session("ses_Language_Culture").ToString()
        If Session("ses_Language_Culture") <> "en-US" Then
            Thread.CurrentThread.CurrentCulture = New CultureInfo(Session("ses_Language_Culture").ToString())

            rm = New ResourceManager("BraveTra.Lang", System.Reflection.Assembly.Load("BraveTra")) 'BraveTra is project name
            ci = Thread.CurrentThread.CurrentCulture
            LoadLanguageSrting()

            ' Russian also swaps the query columns: the vendor flag text becomes Russian and the
            ' status name comes from ruName; only the export list gets Russian aliases, so grid
            ' column names such as Name stay usable by the search filter.
            If Session("ses_Language_Culture") = "ru-RU" Then
                strField = {"tblEmployeeType.EmployeeTypeId", "tblEmployeeType.Name", "iif( tblEmployeeType.IsVendor=1 ,N'да', N'нет') as IsVendor", "tblStatus.ruName as StatusName"}
                strFieldWithoutId = {"tblEmployeeType.Name as [Имя]", "iif( tblEmployeeType.IsVendor=1 ,N'да', N'нет') as [торговец]", "tblStatus.ruName as [Статус]"}
            End If
        End If

        ' LoadTag reads rm, so it has to follow the culture setup above.
        LoadTag()
        
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        
        ' Preferences are looked up by the logged-in employee's AccountId on every request,
        ' although only the page size is used, and only on first load.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        If IsPostBack = False Then
            ' Set once; on postbacks the grid keeps its page size in its own state.
            Grd.PageSize = GeneralPreferences.PageSize.Size

            Dim tagNavigation As NavigationTag = DirectCast(Page.FindControl("tagNavigation"), NavigationTag)

            With tagNavigation
                If Session("ses_Language_Culture") <> "en-US" Then
                    .AddLink(rm.GetString("EmployeeType", ci), "EmployeeType.aspx")
                Else
                    .AddLink("EmployeeType", "EmployeeType.aspx")
                End If
            End With

            Dim tagMenu As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                If Session("ses_Language_Culture") = "ru-RU" Then
                    .strMenuItem = rm.GetString("OrganizationSetup", ci)
                    .strMenuSub = rm.GetString("EmployeeType", ci)
                    LabName.Text = "Имя"
                    LabIsVendor.Text = "торговец"
                    LabStatus.Text = "Статус"
                Else
                    .strMenuItem = "Organization Setup"
                    .strMenuSub = "Employee Type"
                End If
                
            End With

            ' The grid is filled before the status list, and neither is rebuilt on postbacks;
            ' handlers that change data call DataGrid or BindGrid themselves.
            DataGrid()

            FillStatusRadioList()
        End If
    End Sub

    ''' <summary>
    ''' Localizes the texts and tooltips of the action buttons; called only for non-English
    ''' cultures, after rm and ci exist.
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
    End Sub

    ''' <summary>
    ''' Sets file privileges on the start tag and fills the three header controls, with localized
    ''' text for non-English cultures and fixed English titles otherwise.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        Dim tagFormA As FormTagA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        Dim tagFormC As FormTagC = DirectCast(Page.FindControl("tagFormC"), FormTagC)

        If Session("ses_Language_Culture") <> "en-US" Then
            tagHeader.strHeader = rm.GetString("EmployeeType", ci)
            tagFormA.strHeader = rm.GetString("EmployeeType", ci)
            tagFormC.strHeader = rm.GetString("EmployeeType", ci)
        Else
            tagHeader.strHeader = "Employee Types"
            tagFormA.strHeader = "Employee Type"
            tagFormC.strHeader = "Employee Types"
        End If
    End Sub

    ''' <summary>
    ''' Binds the status radio list from Utilities.GetStatus; any failure is stored in the session
    ''' and the user is redirected to the error page.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim td As New TTS.Status
        Dim arrStatuses As New ArrayList
        Try
            arrStatuses = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = arrStatuses
        radStatus.DataValueField = "StatusId"
        ' Only en-US and ru-RU choose a text field; for any other culture DataTextField is left at
        ' its default.
        If Session("ses_Language_Culture") = "en-US" Then
            radStatus.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            radStatus.DataTextField = "ruName"
        End If

        ' The first status is preselected before binding so a new record starts with a status
        ' chosen.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the radio item whose value equals the given status id; if no item matches, the
    ''' current selection stays as it was.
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

    ''' <summary>
    ''' Reloads the whole list, unsorted and unfiltered, and binds it; the data-changing handlers
    ''' call it after saving so the grid shows the new state.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objEmployeeTypes.GetEmployeeTypeDataTable(True, "", "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        If Session("ses_Language_Culture") = "ru-RU" Then
            ' Column indexes 1 to 3 are the name, vendor and status columns of the grid markup;
            ' index 0 is not relabelled.
            Grd.Columns(1).HeaderText = "Имя"
            Grd.Columns(2).HeaderText = "торговец"
            Grd.Columns(3).HeaderText = "Статус"
        End If

        Grd.DataBind()
        ' An empty table leaves the grid blank, so a label tells the user no record was found.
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
    ''' Paging and sorting bind through BindGrid instead of DataGrid, so the Russian headers are
    ''' reapplied after every bind.
    ''' </summary>
    Private Sub Grd_DataBound(sender As Object, e As EventArgs) Handles Grd.DataBound
        If Session("ses_Language_Culture") = "ru-RU" Then
            Grd.Columns(1).HeaderText = "Имя"
            Grd.Columns(2).HeaderText = "торговец"
            Grd.Columns(3).HeaderText = "Статус"
        End If
    End Sub

    Private Sub Grd_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles Grd.RowDataBound
        If Session("ses_Language_Culture") <> "en-US" Then
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Cell 4 of each data row holds the row command link, which becomes the localized
                ' Edit text.
                Dim btnLink As LinkButton = CType(e.Row.Cells(4).Controls(0), LinkButton)
                btnLink.Text = rm.GetString("Edit", ci)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refetches the full list in the saved sort order for the new page; any search filter is
    ''' dropped, so the search box and the edit form are cleared to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(sender As Object, e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The row's data key is the EmployeeTypeId; it fills the form and is kept in ViewState so
        ' update and delete know which record to change.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column toggles its direction, and a different column starts ascending; for
    ''' example Name then Name again gives "Name ASC" then "Name DESC", and Status next gives
    ''' "Status ASC".
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            ' The stored direction strings start with a space because they are appended directly
            ' to the column name to form DataView.Sort.
            If Me.ViewState("sortExprType") IsNot Nothing Then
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
    ''' Fetches the full list and wraps it in a DataView sorted by the saved expression, or uses the
    ''' default view when no sort has been chosen.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim Data As New DataView

        ' Retrieve the transactions from a middle-tier object...
        Try
            dt = objEmployeeTypes.GetEmployeeTypeDataTable(True, "", "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Sort the DataTable into a DataView
        If ViewState("sortExpr") IsNot Nothing Then
            Data = New DataView
            Data.Table = dt
            ' For example sortExpr "Name" and sortExprType " DESC" give the sort string "Name
            ' DESC".
            Data.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            Data = dt.DefaultView
        End If
        ' Return a DataView of the DataTable
        Return Data
    End Function

    ''' <summary>
    ''' Search variant: fetches the full list again and filters it in memory by name, ignoring any
    ''' saved sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim Data As New DataView

        ' Retrieve the transactions from a middle-tier object...
        Try
            dt = objEmployeeTypes.GetEmployeeTypeDataTable(True, "", "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Data = New DataView
        Data.Table = dt
        Data.Sort = String.Empty

        Dim intSearch As String = strSearch
        Dim nonNumeric As Regex = New Regex("[^0-9]")
        intSearch = nonNumeric.Replace(intSearch, "")

        Dim Number As Integer
        Integer.TryParse(intSearch, Number)
        ' The pattern matches the text anywhere in Name; for example a search of 50%'s becomes the
        ' filter Name LIKE '%50[%]''s%'.
        Data.RowFilter = "Name LIKE '%" & EscapeLikeValue(strSearch) & "%'"

        ' Return a DataView of the DataTable
        Return Data
    End Function

    ''' <summary>
    ''' Resets the form to add mode: fields emptied, grid selection and the stored record id
    ''' removed, Save buttons shown and Update and Delete hidden.
    ''' </summary>
    Private Sub ClearValue()
        txtName.Text = ""
        chkIsVendor.Checked = False
        ' Selects the second status item after a reset, whereas FillStatusRadioList starts with
        ' the first.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads one record by id into objEmployeeType and the form, then switches the buttons to edit
    ''' mode.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objEmployeeType = objEmployeeTypes.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtName.Text = objEmployeeType.Name.ToString
        chkIsVendor.Checked = objEmployeeType.IsVendor
        SetValuesStatus(objEmployeeType.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        If Session("ses_Language_Culture") = "ru-RU" Then
            ' The record name is JavaScript-encoded so quotes or backslashes in it cannot break
            ' the string in the confirm dialog.
            imgDelete.Attributes("onclick") = "javascript:return confirm('Удалить Сотрудник Тип имени " & HttpUtility.JavaScriptStringEncode(objEmployeeType.Name) & " ?')"
        Else
            imgDelete.Attributes("onclick") = "javascript:return confirm('Delete EmployeeType named " & HttpUtility.JavaScriptStringEncode(objEmployeeType.Name) & " ?')"
        End If
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()
        ' An empty search box shows the full list in the saved sort order instead of filtering by
        ' an empty pattern.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ' Clearing after the search drops any selected record, so the form cannot point at a row
        ' that is no longer shown.
        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        ' Update reloads the stored record first, so fields the form does not show keep their
        ' saved values when GetValuse overwrites the rest.
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                objEmployeeType = objEmployeeTypes.GetById(Me.ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            ' The grid is rebuilt from the database after saving so the list shows the change.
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

    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                ' Delete does not remove the row; it sets the record's status to a fixed status
                ' id, and the returned object is then saved.
                objEmployeeType = objEmployeeTypes.SetStatusGUID(Me.ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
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

    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click

        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Same as Save but leaves the form panel open for the next entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form into objEmployeeType, choosing edit or create by whether ViewState holds a
    ''' record id; the bEdit argument does not affect that choice.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Me.ViewState("IDExpr") IsNot Nothing Then
            objEmployeeType.EmployeeTypeId = New Guid(Me.ViewState("IDExpr").ToString)
            ' A changed status goes through SetStatusGUID, which replaces objEmployeeType with the
            ' object it returns, so the assignments that follow apply to that returned object.
            If objEmployeeType.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objEmployeeType = objEmployeeTypes.SetStatusGUID(Me.ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Timestamps are the server clock converted into the logged-in employee's time zone,
            ' so stored times follow the user's zone.
            objEmployeeType.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmployeeType.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            ' New records take the chosen status and record its time as both status change and
            ' creation time.
            objEmployeeType.StatusId = New Guid(radStatus.SelectedItem.Value)
            objEmployeeType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

            objEmployeeType.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objEmployeeType.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        ' Set in both branches so the record always belongs to the logged-in employee's account.
        objEmployeeType.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        objEmployeeType.Name = txtName.Text.ToString
        objEmployeeType.IsVendor = chkIsVendor.Checked
    End Sub

    ''' <summary>
    ''' Persists objEmployeeType; only TSException is caught and sent to the error page, and other
    ''' exception types are not caught here.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objEmployeeTypes.Save(objEmployeeType, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Exports every row, not only the current grid page, by rendering a throwaway DataGrid to HTML
    ''' and sending it with a Word content type.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        ' UTF-16 output with its byte order mark written first, so the receiving program can
        ' detect the encoding of the Cyrillic and other non-ASCII text.
        objResponse.ContentEncoding = Encoding.Unicode
        objResponse.BinaryWrite(Encoding.Unicode.GetPreamble())

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dataGrid1 As New DataGrid()
                Dim dtsource As DataTable
                Try
                    dtsource = objEmployeeTypes.GetEmployeeTypeDataTable(True, "", "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dataGrid1.DataSource = dtsource
                dataGrid1.DataBind()
                dataGrid1.RenderControl(hw)


                objResponse.Write(sw.ToString())
                ' Ending the response stops the page from rendering its own HTML after the
                ' exported content.
                objResponse.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML export as the Word button, served as an Excel attachment.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        objResponse.ContentEncoding = Encoding.Unicode
        objResponse.BinaryWrite(Encoding.Unicode.GetPreamble())

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dataGrid1 As New DataGrid()
                Dim dtsource As DataTable
                Try
                    dtsource = objEmployeeTypes.GetEmployeeTypeDataTable(True, "", "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dataGrid1.DataSource = dtsource
                dataGrid1.DataBind()
                dataGrid1.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a MigraDoc document from the full export table through PDFform, renders it to PDF in
    ''' memory and sends the bytes as an attachment.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"

        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        objResponse.ContentEncoding = Encoding.Unicode

        ' Unlike the other exports this query is not wrapped in a Try, so a failure here is not
        ' sent to the error page.
        Dim pdfForm As New PDFform(objEmployeeTypes.GetEmployeeTypeDataTable(True, "", "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin))
        Dim pdfDoc As Document = pdfForm.CreateDocument
        pdfDoc.UseCmykColor = True
        ' The True argument asks the renderer for Unicode text output, so non-Latin names render
        ' in the PDF.
        Dim pdfRenderer As MigraDocCore.Rendering.PdfDocumentRenderer = New PdfDocumentRenderer(True)
        pdfRenderer.Document = pdfDoc
        pdfRenderer.RenderDocument()
        Dim memStream As New MemoryStream()
        ' Passing False leaves the memory stream open after saving so its bytes can still be read.
        pdfRenderer.PdfDocument.Save(DirectCast(memStream, Stream), False)
        objResponse.BinaryWrite(memStream.ToArray)

        objResponse.[End]()
    End Sub

    ''' <summary>
    ''' Writes the export table as comma-separated text: a header row of column names, then one line
    ''' per record, each field followed by a comma and each line ended by CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Response.ContentEncoding = Encoding.Unicode
        Response.BinaryWrite(Encoding.Unicode.GetPreamble())

        Dim dt As New DataTable
        Dim sb As StringBuilder = New StringBuilder
        Try
            dt = objEmployeeTypes.GetEmployeeTypeDataTable(True, "", "", False, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Header names are written as they are, without CsvField quoting.
        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)

        'By below code we are generating actual data.
        For a As Integer = 0 To dt.Rows.Count - 1
            ' Each data value goes through CsvField so commas, quotes or line breaks inside it do
            ' not split the field.
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append(CsvField(dt.Rows(a)(k).ToString) + ",")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString)
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Escapes text for a DataView LIKE filter: wildcard and bracket characters are wrapped in
    ''' brackets so they match literally, and single quotes are doubled so the quoted filter string
    ''' stays closed.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sbValue As New StringBuilder
        For Each c As Char In strValue
            Select Case c
                Case "*"c, "%"c, "["c, "]"c
                    sbValue.Append("[").Append(c).Append("]")
                Case "'"c
                    sbValue.Append("''")
                Case Else
                    sbValue.Append(c)
            End Select
        Next
        Return sbValue.ToString
    End Function

    ''' <summary>
    ''' Quotes a CSV field only when it contains a comma, double quote, CR or LF; for example a,b
    ''' becomes "a,b", say "hi" becomes "say ""hi""", and plain text is returned unchanged.
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function
End Class
