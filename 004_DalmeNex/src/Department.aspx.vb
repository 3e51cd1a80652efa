' Runs a web page for maintaining the departments of the signed-in employee's account: a grid
' lists them, an entry panel adds, edits or changes the status of one record, and buttons export
' the list to Word, Excel, PDF and CSV. Page_Load checks the session, sets the culture and
' localized captions, and on the first load only binds the grid and the status radio list.
' Selecting a row stores its key in ViewState("IDExpr"); update and delete need that key, and
' GetValuse uses its absence to fill creation fields instead of modification fields. Each save
' path fills objDepartment, calls SaveValues, calls ClearValue and then rebinds the grid.
Imports System.Data
Imports TTS




Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text


Imports MigraDocCore.DocumentObjectModel
Imports MigraDocCore.Rendering
Imports System.Threading
Imports System.Globalization

''' <summary>
''' Fields below are rebuilt on every request, so anything that must survive a postback is kept in
''' ViewState or Session instead.
''' </summary>
Public Class Department
    Inherits System.Web.UI.Page
    '************************************************************ 
    '*** This form allows the user to enter a Department with ID, Code, Name, Status, 
    '*** There is also a listing of all departments in gridview 
    '*** Once entries are made, the user clicks on Save to save the new Department or Cancel to cancle the new Department.
    '*** If the user clicks on a Department in the gridview, the page posts back and
    '*** all Department information is displayed.  The user can then edit and Save the changes
    '*** or also Delete the Department.
    '************************************************************

    Dim GeneralPreferences As GeneralPreferences = New GeneralPreferences
    ''' <summary>
    ''' GeneralPreferencess is the loader; Page_Load replaces the GeneralPreferences instance above
    ''' with the account's stored preferences on every request.
    ''' </summary>
    Dim GeneralPreferencess As GeneralPreferencess = New GeneralPreferencess
    'define
    Dim objDepartment As TTS.Department = New TTS.Department
    ''' <summary>
    ''' objDepartment is the working record shared by SetValue, GetValuse, the status calls and
    ''' SaveValues; objDepartments performs every department read and write on this page.
    ''' </summary>
    Dim objDepartments As Departments = New Departments
    ''' <summary>
    ''' Passed unchanged as the third argument of Utilities.GetStatus; nothing on this page
    ''' reassigns it.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Holds the table most recently fetched by DataGrid or either BindGrid overload.
    ''' </summary>
    Dim dt As DataTable = New DataTable

    ' for multi language
    Dim strField() As String = {"tblDepartment.DepartmentId", "tblDepartment.ID", "tblDepartment.Code", "tblDepartment.Name", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' strField feeds the grid and also selects DepartmentId; the exports use strFieldWithoutId
    ''' instead. The status column is aliased StatusName, which the search filter in BindGrid
    ''' depends on.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblDepartment.ID", "tblDepartment.Code", "tblDepartment.Name", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' A left outer join keeps departments whose StatusId has no matching tblStatus row, with a
    ''' null status name.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblDepartment.StatusId = tblStatus.StatusId"}
    ' end for multi language


    ' for multi language
    Dim rm As System.Resources.ResourceManager
    ''' <summary>
    ''' rm and ci are assigned only when the culture is not en-US, so each use of rm sits behind a
    ''' culture test that rules out en-US.
    ''' </summary>
    Dim ci As CultureInfo

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Add a handler to prevent this page from being displayed if the user hasn't logged in.

        If Session("ses_object_type") Is Nothing Then
            ' Ending the response stops the page before later lines read session values that would
            ' be missing.
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' The session culture must be set; a missing value fails at ToString before any other work
        ' is done.
        Page.Culture = Session("ses_Language_Culture").ToString()
        If Session("ses_Language_Culture") <> "en-US" Then
            ' The thread culture is switched so that ci, taken from it below, drives the resource
            ' lookups.
            Thread.CurrentThread.CurrentCulture = New CultureInfo(Session("ses_Language_Culture").ToString())
            rm = New System.Resources.ResourceManager("BraveTra.Lang", System.Reflection.Assembly.Load("BraveTra"))
            ci = Thread.CurrentThread.CurrentCulture
            LoadLanguageSrting()
            ' The Russian grid list keeps the StatusName alias so the search filter still works,
            ' while the export list renames columns, and those names become the export headers.
            If Session("ses_Language_Culture") = "ru-RU" Then
                strField = New String() {"tblDepartment.DepartmentId", "tblDepartment.ID", "tblDepartment.Code", "tblDepartment.Name", "tblStatus.ruName as StatusName"}
                strFieldWithoutId = New String() {"tblDepartment.ID", "tblDepartment.Code as [код]", "tblDepartment.Name as [Имя]", "tblStatus.ruName as [Статус]"}
            End If
        End If

        ' Registered on every request, postbacks included, because it sits outside the IsPostBack
        ' test.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Called before the first-load block on every request; for non-English cultures it needs
        ' rm, set just above.
        LoadTag()
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        If IsPostBack = False Then
            ' The page size comes from the account's preferences and is applied only on the first
            ' load.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim objNavigationTag As NavigationTag = CType(Page.FindControl("tagNavigation"), UserControl)

            With objNavigationTag
                If Session("ses_Language_Culture") <> "en-US" Then
                    .AddLink(rm.GetString("Department", ci), "Department.aspx")
                Else
                    .AddLink("Department", "Department.aspx")
                End If

            End With

            Dim objMenuTag As MenuTag = CType(Page.FindControl("tagMenu"), UserControl)
            objMenuTag.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            If Session("ses_Language_Culture") = "ru-RU" Then

                objMenuTag.strMenuItem = rm.GetString("OrganizationSetup", ci)

                objMenuTag.strMenuSub = rm.GetString("Department", ci)

                ' Only Russian replaces these three labels; other cultures keep the text from the
                ' markup.
                Me.LabName.Text = "имя"
                Me.LabStatus.Text = "Статус"
                Me.LabCode.Text = "код"
            Else
                objMenuTag.strMenuItem = "Organization Setup"
                objMenuTag.strMenuSub = "Department"
            End If

            ' Binding happens only on the first load; postbacks rebind through the sorting,
            ' paging, search and save handlers.
            DataGrid()
            FillStatusRadioList()
        End If

        ' LabID carries the "entry already exists" message and is hidden again on every request.
        LabID.Visible = False
    End Sub
    ''' <summary>
    ''' Copies localized captions, tooltips and validator messages from the resources; it runs only
    ''' after rm and ci have been set for a non-English culture.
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


        rfvID.Text = rm.GetString("RequiredFiled", ci)
        CvID.Text = rm.GetString("NumericValidator", ci)
        LabID.Text = rm.GetString("Entryalreadyexists", ci)

        rfvName.Text = rm.GetString("RequiredFiled", ci)
        rfvStatusId.Text = rm.GetString("RequiredFiled", ci)
    End Sub
    ''' <summary>
    ''' Locates the shared user controls by id and casts them; SetFilePrivileges runs on every
    ''' request. English uses "Departments" for the page header and form C and "Department" for form
    ''' A, whereas other cultures use one resource string for all three.
    ''' </summary>
    Private Sub LoadTag()

        Dim objStartTags As StartTags = CType(Page.FindControl("tagStartTags"), UserControl)
        objStartTags.SetFilePrivileges()

        Dim objHeaderTag As HeaderTag = CType(Page.FindControl("tagHeader"), UserControl)
        Dim objFormTagA As FormTagA = CType(Page.FindControl("tagFormA"), UserControl)
        Dim objFormTagC As FormTagC = CType(Page.FindControl("tagFormC"), UserControl)
        If Session("ses_Language_Culture") <> "en-US" Then
            objHeaderTag.strHeader = rm.GetString("Department", ci)
            objFormTagA.strHeader = rm.GetString("Department", ci)
            objFormTagC.strHeader = rm.GetString("Department", ci)
        Else
            objHeaderTag.strHeader = "Departments"
            objFormTagA.strHeader = "Department"
            objFormTagC.strHeader = "Departments"
        End If
    End Sub

    ''' <summary>
    ''' Loads the status choices from Utilities.GetStatus; a failure is stored in the session and
    ''' the user is sent to the error page.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim aryTemp As ArrayList
        Dim objStatus As New TTS.Status

        ' For status, filter by status table, component = Department, active
        aryTemp = New ArrayList()

        Try
            aryTemp = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = aryTemp
        radStatus.DataValueField = "StatusId"
        ' Only en-US and ru-RU pick a text field; other cultures leave DataTextField at its
        ' default.
        If Session("ses_Language_Culture") = "en-US" Then
            radStatus.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            radStatus.DataTextField = "ruName"
        End If
        ' Setting the index before DataBind is allowed; the list applies it once binding creates
        ' the items, which preselects the first status.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the radio item whose value equals the given StatusId; when none matches, the current
    ''' selection is left unchanged.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intCount As Integer = 0
        Dim i As Integer
        ' Search through Status radio list until StatusId found, then check it.
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Fetches every department of the account with strField and strJoin and binds them with no
    ''' sort or filter, which is the state after any save.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        ' for multi language
        If Session("ses_Language_Culture") = "ru-RU" Then
            ' Columns 2, 3 and 4 get the Russian captions for code, name and status before
            ' binding.
            Grd.Columns(2).HeaderText = "код"
            Grd.Columns(3).HeaderText = "Имя"
            Grd.Columns(4).HeaderText = "Статус"
        End If
        Grd.DataBind()
        ' An empty result shows the no-record label instead of leaving the grid blank.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            If Session("ses_Language_Culture") = "ru-RU" Then

                lblNoRecordMessage.Text = "<br/>( Нет Запись не найдено)"

            Else
                lblNoRecordMessage.Text = "<br/>(No Location found)"
            End If
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs after every bind, so binds through BindGrid during paging, sorting and searching also
    ''' get the Russian column captions.
    ''' </summary>
    Private Sub Grd_DataBound(ByVal sender As Object, ByVal e As EventArgs) Handles Grd.DataBound
        ' for multi language
        If Session("ses_Language_Culture") = "ru-RU" Then
            Grd.Columns(2).HeaderText = "код"
            Grd.Columns(3).HeaderText = "Имя"
            Grd.Columns(4).HeaderText = "Статус"
        End If
    End Sub

    Private Sub Grd_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles Grd.RowDataBound
        ' for multi language
        If Session("ses_Language_Culture") <> "en-US" Then
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim obj As LinkButton
                ' The first control in cell 5 of each data row is cast to LinkButton and given the
                ' localized "Edit" text; another control type there would make this cast fail.
                obj = e.Row.Cells(5).Controls.Item(0)
                obj.Text = rm.GetString("Edit", ci)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paging rebinds through BindGrid(), which keeps the stored sort but not a search filter, and
    ''' the search box is cleared to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Loads the chosen record into the form and opens the panel; the key kept in
    ''' ViewState("IDExpr") is what update, delete and GetValuse read later.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        'set value for selected
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column again flips between " ASC" and " DESC", and a new column starts at
    ''' " ASC". For example, clicking Name, then Name, then Code gives Name ASC, Name DESC, Code
    ''' ASC.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If (Me.ViewState("sortExpr") = e.SortExpression) Then
            If Not Me.ViewState("sortExprType") Is Nothing Then
                If Me.ViewState("sortExprType") = " DESC" Then
                    Me.ViewState("sortExprType") = " ASC"
                ElseIf Me.ViewState("sortExprType") = " ASC" Then
                    Me.ViewState("sortExprType") = " DESC"
                End If
            End If

        Else
            'New Sort so start with Ascending
            Me.ViewState("sortExprType") = " ASC"
        End If
        ' The expression is stored after the comparison above, so the next click is compared with
        ' this one.
        Me.ViewState("sortExpr") = e.SortExpression

        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Refetches the data and applies the stored sort by joining expression and direction, for
    ''' example "Name" &amp; " DESC" gives "Name DESC"; with no stored sort it returns the table's
    ''' default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As DataView
        dv = New DataView
        Try
            dt = objDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Me.ViewState("sortExpr") Is Nothing = False Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Refetches the data, drops any sort and filters by the search text across code, name and
    ''' status name, plus an ID match.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As DataView = New DataView
        Dim strSort As String
        Dim intNumber As Integer
        Dim regex = New System.Text.RegularExpressions.Regex("[^0-9]")


        Try
            dt = objDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        strSort = strSearch
        ' Only the digits of the search are kept for the ID test: "HR-12" becomes "12", so the
        ' filter includes ID in(12). Text without digits, or a number too large for Integer, fails
        ' TryParse and leaves intNumber at 0, so the clause becomes ID in(0).
        strSort = regex.Replace(strSort, "")
        Integer.TryParse(strSort, intNumber)
        ' escape quotes and LIKE wildcards of the search text
        Dim sbFilter As New StringBuilder
        ' In a DataView LIKE pattern, brackets, "*" and "%" are treated as literal only when
        ' wrapped in brackets, and a single quote must be doubled; for example "50%" becomes
        ' "50[%]" and "O'Neil" becomes "O''Neil".
        For Each ch As Char In strSearch
            If ch = "["c OrElse ch = "]"c OrElse ch = "*"c OrElse ch = "%"c Then
                sbFilter.Append("[" & ch & "]")
            ElseIf ch = "'"c Then
                sbFilter.Append("''")
            Else
                sbFilter.Append(ch)
            End If
        Next
        Dim strFilter As String = sbFilter.ToString
        dv.RowFilter = "Code LIKE '%" & strFilter & "%' Or Name LIKE '%" & strFilter & "%' Or StatusName LIKE '%" & strFilter & "%' Or ID in(" & intNumber & ")"
        Return dv
    End Function

    ''' <summary>
    ''' Puts the form into add mode: fields emptied, grid selection removed, and IDExpr cleared so
    ''' the next GetValuse fills creation fields. Save and Save-more are shown and Delete and Update
    ''' are hidden, the reverse of SetValue.
    ''' </summary>
    Private Sub ClearValue()
        'Clear values on form
        txtID.Text = ""
        txtCode.Text = ""
        txtName.Text = ""
        radStatus.SelectedIndex = 1

        'clear gridview selected index
        Grd.SelectedIndex = -1

        Me.ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads one department by key into the form and switches the buttons to edit mode.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        'get department from db
        Try
            objDepartment = objDepartments.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' An ID of 0 is shown as an empty box; GetValuse turns an empty box back into 0.
        txtID.Text = IIf(objDepartment.ID = 0, "", objDepartment.ID)
        txtCode.Text = objDepartment.Code.ToString
        txtName.Text = objDepartment.Name.ToString

        SetValuesStatus(objDepartment.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' for multi language
        If Session("ses_Language_Culture") = "ru-RU" Then
            ' The name is JavaScript-encoded so quotes in it cannot end the script string; if the
            ' user dismisses the confirm, the click returns false and no postback is made.
            imgDelete.Attributes("onclick") = "javascript:return confirm('Удалить отдел имени " & System.Web.HttpUtility.JavaScriptStringEncode(objDepartment.Name) & " ?')"
        Else
            imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Department named " & System.Web.HttpUtility.JavaScriptStringEncode(objDepartment.Name) & " ?')"
        End If
        ' end for multi language
    End Sub

    ''' <summary>
    ''' An empty search box gives the full list in the stored sort order, and any other text gives
    ''' the filtered, unsorted view.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String
        strSearch = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Does nothing unless a row was selected. The record is reread from the store by its key, then
    ''' the form values are copied over it, so fields the form does not show keep their stored
    ''' values.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        If Me.ViewState("IDExpr") Is Nothing = False Then
            'get department from web page
            Try
                objDepartment = objDepartments.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            GetValuse(True)
            SaveValues()
            ClearValue()

            'close matrix panel
            upAddIn.Visible = False

            DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()


        'close matrix panel
        upAddIn.Visible = False


    End Sub

    ''' <summary>
    ''' Clearing first removes any selected key, so saving this entry creates a record. The proposed
    ''' ID is one above IDCheck's result; for example, 7 gives 8.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()


        Dim intID As Integer = objDepartments.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = intID.ToString

        'Show panel
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Delete does not call a delete method: it passes a fixed status id to SetStatusGUID and saves
    ''' the object that call returns.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgDelete.Click
        If Me.ViewState("IDExpr") Is Nothing = False Then
            'delete department 
            Try
                objDepartment = objDepartments.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            ClearValue()
            'close matrix panel
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Save is visible only in add mode, so IDExpr is normally empty here and GetValuse fills the
    ''' creation fields.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        'close matrix panel
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Unlike Save, the panel stays open and the next ID is proposed at once, so several
    ''' departments can be entered one after another.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        'get new id
        Dim intID As Integer = objDepartments.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = intID.ToString

        DataGrid()
    End Sub

    ''' <summary>
    ''' With a selected key, the edit branch applies a status change through SetStatusGUID only when
    ''' the chosen radio value differs from the stored one; objDepartment is then replaced by the
    ''' returned object before the modification stamps are set. Without a key, status, creator and
    ''' both dates are set for a new record. Every timestamp is the server's current time converted
    ''' into the employee's time zone.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        'add to object
        If Me.ViewState("IDExpr") Is Nothing = False Then
            objDepartment.DepartmentId = New Guid(Me.ViewState("IDExpr").ToString)
            If Not objDepartment.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objDepartment = objDepartments.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            objDepartment.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objDepartment.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)

        Else
            objDepartment.StatusId = New Guid(radStatus.SelectedItem.Value)
            objDepartment.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objDepartment.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objDepartment.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objDepartment.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        ' An empty ID box is stored as 0; other text is converted implicitly to the numeric ID.
        objDepartment.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objDepartment.Code = txtCode.Text.ToString
        objDepartment.Name = txtName.Text.ToString

    End Sub

    ''' <summary>
    ''' Only TSException is caught and sent to the error page; other exception types from Save
    ''' propagate.
    ''' </summary>
    Private Sub SaveValues()

        Try
            ' call save in db objDepartments 
            objDepartments.Save(objDepartment, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Renders a fresh DataGrid over the export field list into HTML and sends it with a .doc name
    ''' and a Unicode byte-order mark, so Word opens the HTML table; Response.End keeps the page's
    ''' own markup out of the file.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Response.ContentEncoding = Encoding.Unicode
        Response.BinaryWrite(Encoding.Unicode.GetPreamble())

        Using objStringWriter As New StringWriter()
            Using objHtmlWriter As New HtmlTextWriter(objStringWriter)
                Dim dg2 As New System.Web.UI.WebControls.DataGrid
                Try
                    dg2.DataSource = objDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg2.DataBind()
                dg2.RenderControl(objHtmlWriter)
                Response.Write(objStringWriter.ToString())
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same HTML-table method as the Word export, sent with an Excel content type and an
    ''' .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Response.ContentEncoding = Encoding.Unicode
        Response.BinaryWrite(Encoding.Unicode.GetPreamble())

        Using sw As New StringWriter()
            Using objHtmlWriter As New HtmlTextWriter(sw)
                Dim dg2 As New System.Web.UI.WebControls.DataGrid

                Try
                    dg2.DataSource = objDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dg2.DataBind()
                dg2.RenderControl(objHtmlWriter)
                Response.Write(sw.ToString())
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' PDFform builds a MigraDoc document from the export table; PdfDocumentRenderer(True) renders
    ''' it with Unicode fonts, and the saved bytes are written from a memory stream before the
    ''' response ends.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Response.ContentEncoding = Encoding.Unicode
        ' Create a MigraDocCore document
        Dim objReportName As New PDFform(objDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin))
        Dim doc As Document = objReportName.CreateDocument()
        doc.UseCmykColor = True
        Dim pdfRenderer = New PdfDocumentRenderer(True)
        pdfRenderer.Document = doc
        pdfRenderer.RenderDocument()

        ' Save the document...
        Dim memStream As New MemoryStream()
        pdfRenderer.PdfDocument.Save(memStream, False)

        Response.BinaryWrite(memStream.ToArray())
        Response.End()

    End Sub
    ''' <summary>
    ''' Values are quoted and joined with commas. Every line, header included, ends with a
    ''' comma, e.g. "3","HR","Human Resources","Active",.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        ' Column names are written as they are, each followed by a comma. Every value is quoted
        ' with embedded quotes doubled, so He said "hi" becomes "He said ""hi""",. Rows end with
        ' CR LF, and an empty table gives just the header line. Under Russian the headers are the
        ' aliased Russian column names.
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Response.ContentEncoding = Encoding.Unicode
        Response.BinaryWrite(Encoding.Unicode.GetPreamble())
        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Try
            dt = objDepartments.GetDepartmentDataTable(True, "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ","c)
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
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
End Class
