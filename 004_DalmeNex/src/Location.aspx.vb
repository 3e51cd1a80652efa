' Serves the page that lists, searches, sorts, adds, edits, soft-deletes and exports the locations
' of the signed-in employee's account. Page_Load checks the session and sets the culture and
' localized captions; on the first request it also binds the grid and the status radio list, and
' later postbacks are handled by the grid and button events. Selecting a row stores its key in
' ViewState("IDExpr"), which puts GetValuse into edit mode; ClearValue removes the key to return
' to add mode. The add and update handlers run GetValuse to fill objLocation, then SaveValues,
' then ClearValue and a grid reload. Each export fetches a fresh table with strFieldWithoutId and
' ends the response after writing the file.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Location
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load by the preferences loaded for the account; only its PageSize is used,
    ''' to size the grid on the first request.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' The working location: a new instance each request for adds, replaced by GetById or
    ''' SetStatusGUID results for edits and deletes, and finally handed to Save.
    ''' </summary>
    Dim objLocation As New TTS.Location
    Dim objLocations As New TTS.Locations
    ''' <summary>
    ''' Never changed on this page; it is passed unchanged to TTS.Utilities.GetStatus when the
    ''' status list is filled.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Holds the last table fetched by DataGrid or BindGrid; each query overwrites it.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Grid columns; LocationId is queried here but not in strFieldWithoutId, and the status name
    ''' is aliased StatusName because the search filter in BindGrid(strSearch) refers to that column
    ''' name.
    ''' </summary>
    Dim strField() As String = {"tblLocation.LocationId", "tblLocation.ID", "tblLocation.Name", _
                                 "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Export column set, the grid list minus LocationId, so the Word, Excel, PDF and CSV files
    ''' show only ID, name and status.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblLocation.ID", "tblLocation.Name", _
                                 "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The LEFT OUTER JOIN keeps locations whose StatusId matches no tblStatus row; their status
    ''' column comes back null.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblLocation.StatusId = tblStatus.StatusId"}

    ''' <summary>
    ''' Created only when the session culture is not en-US, so every use of rm and ci below sits
    ''' behind a culture check.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager
    Dim ci As System.Globalization.CultureInfo

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object type the user is sent to Login.aspx, and Response.End stops the
        ' rest of Page_Load from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Page.Culture follows the culture string kept in the session, such as ru-RU.
        Page.Culture = Session("ses_Language_Culture").ToString

        ' Registers a client script block so setupResponsiveTables() runs after each page or
        ' partial-page load.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        If Session("ses_Language_Culture") <> "en-US" Then
            Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(Session("ses_Language_Culture").ToString())

            ' Strings come from the BraveTra.Lang resource set in the BraveTra assembly; ci
            ' captures the thread culture just set, so lookups return text for the session's
            ' language.
            rm = New Resources.ResourceManager("BraveTra.Lang", System.Reflection.Assembly.Load("BraveTra"))
            ci = Threading.Thread.CurrentThread.CurrentCulture

            '' Load label data from resource file 
            LoadLanguageSrting()

            ' The field lists are rebuilt for ru-RU on every request because the fields start from
            ' the English lists each time the page object is created. The grid list reads ruName
            ' but keeps the StatusName alias the search filter needs, while the export list uses
            ' Russian aliases that become the file headers.
            If Session("ses_Language_Culture") = "ru-RU" Then
                strField = New String() {"tblLocation.LocationId", "tblLocation.ID", "tblLocation.Name", _
                                 "tblStatus.ruName as StatusName"}

                strFieldWithoutId = New String() {"tblLocation.ID", "tblLocation.Name as [Имя]", _
                                 "tblStatus.ruName as [Статус]"}
            End If
        End If

        ' LoadTag runs after rm and ci are set, since it reads from them for non-en-US cultures.
        LoadTag()

        ' Loaded on every request, though its PageSize is only applied on the first one.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        If Not IsPostBack Then
            ' Set once; the GridView keeps its PageSize across postbacks in view state.
            Grd.PageSize = GeneralPreferences.PageSize.Size

            ' Adds a breadcrumb link to this page, captioned from resources unless the culture is
            ' en-US.
            Dim c1 As UserControl = CType(Page.FindControl("tagNavigation"), System.Web.UI.UserControl)
            Dim tag1 As NavigationTag = CType(c1, NavigationTag)
            With tag1
                If Session("ses_Language_Culture") <> "en-US" Then
                    .AddLink(rm.GetString("Location", ci), "Location.aspx")
                Else
                    .AddLink("Location", "Location.aspx")
                End If
            End With

            Dim c As UserControl = CType(Page.FindControl("tagMenu"), System.Web.UI.UserControl)
            Dim tag As MenuTag = CType(c, MenuTag)
            With tag

                ' Fixed menu identifier handed to the MenuTag control together with the menu item
                ' and sub-item captions.
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"

                ' Only ru-RU gets translated menu captions and the hard-coded Russian form labels;
                ' every other culture falls back to the English menu text.
                If Session("ses_Language_Culture") = "ru-RU" Then
                    .strMenuItem = rm.GetString("OrganizationSetup", ci)
                    .strMenuSub = rm.GetString("Location", ci)

                    LabName.Text = "имя"
                    LabStatus.Text = "Статус"
                Else
                    .strMenuItem = "Organization Setup"
                    .strMenuSub = "Location"
                End If
            End With

            ''Loading All Grid
            DataGrid()

            FillStatusRadioList()
        End If

        ' Hidden on every request, so a message shown on an earlier response does not carry over.
        LabID.Visible = False

    End Sub

    ''' <summary>
    ''' Copies localized captions and tooltips onto the buttons and validator messages; it is called
    ''' only when rm and ci exist, that is for cultures other than en-US.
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
    ''' Finds the start, header and two form tag controls by ID, applies file privileges through the
    ''' start tag, and sets the three header captions from resources or English text.
    ''' </summary>
    Private Sub LoadTag()
        Dim c As UserControl = CType(Page.FindControl("tagStartTags"), System.Web.UI.UserControl)
        Dim tag As StartTags = CType(c, StartTags)
        tag.SetFilePrivileges()

        Dim c1 As UserControl = CType(Page.FindControl("tagHeader"), System.Web.UI.UserControl)
        Dim tag1 As HeaderTag = CType(c1, HeaderTag)

        Dim c2 As UserControl = CType(Page.FindControl("tagFormA"), System.Web.UI.UserControl)
        Dim tagA As FormTagA = CType(c2, FormTagA)

        Dim c4 As UserControl = CType(Page.FindControl("tagFormC"), System.Web.UI.UserControl)
        Dim tagC As FormTagC = CType(c4, FormTagC)

        If Session("ses_Language_Culture") <> "en-US" Then
            tag1.strHeader = rm.GetString("Location", ci)
            tagA.strHeader = rm.GetString("Location", ci)
            tagC.strHeader = rm.GetString("Location", ci)
        Else
            tag1.strHeader = "Locations"
            tagA.strHeader = "Location"
            tagC.strHeader = "Locations"
        End If

    End Sub


    ''' <summary>
    ''' Binds the status radio list with StatusId as the value; the text column is Name for en-US
    ''' and ruName for ru-RU, and any other culture leaves DataTextField unset.
    ''' </summary>
    Private Sub FillStatusRadioList()

        Dim objStatus As New TTS.Status
        Dim arrList As New ArrayList

        Try
            arrList = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch objException As Exception
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = arrList
        radStatus.DataValueField = "StatusId"
        If Session("ses_Language_Culture") = "en-US" Then
            radStatus.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            radStatus.DataTextField = "ruName"
        End If
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Linear scan that selects the radio item whose value equals the given status ID text; when
    ''' none matches, the current selection stays as it was.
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
    ''' Binds every location of the account unsorted and unfiltered, so any active sort or search is
    ''' not applied here. The Russian headers for columns 2 and 3 are set before binding.
    ''' </summary>
    Private Sub DataGrid()

        Try
            ' This argument list, including the #1/1/1900# dates, is the same in every query on
            ' the page; only the field list differs between the grid and the exports.
            dt = objLocations.GetLocationDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch objException As Exception
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt

        If Session("ses_Language_Culture") = "ru-RU" Then
            Grd.Columns(2).HeaderText = "Имя"
            Grd.Columns(3).HeaderText = "Статус"
        End If

        Grd.DataBind()

        ' An empty table shows a localized no-record note under the grid; otherwise the note is
        ' hidden.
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
    ''' Reapplies the ru-RU header texts after each bind, covering rebinds from paging, sorting and
    ''' search that do not pass through DataGrid.
    ''' </summary>
    Private Sub Grd_DataBound(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grd.DataBound

        If Session("ses_Language_Culture") = "ru-RU" Then
            Grd.Columns(2).HeaderText = "Имя"
            Grd.Columns(3).HeaderText = "Статус"
        End If

    End Sub

    ''' <summary>
    ''' Moves to the requested page and rebinds through BindGrid() so the saved sort is kept; the
    ''' search box is cleared because this path does not apply the text filter.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()

        txtSearch.Text = ""

    End Sub

    Private Sub Grd_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles Grd.RowDataBound

        If Session("ses_Language_Culture") <> "en-US" Then
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim l1 As LinkButton
                ' Cell 4 is taken as the edit column; its first control is cast to a LinkButton
                ' and given the localized Edit text.
                l1 = CType(e.Row.Cells(4).Controls(0), LinkButton)
                l1.Text = rm.GetString("Edit", ci)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the chosen location into the form by its data key, shows the edit panel, and stores
    ''' the key in ViewState("IDExpr"), which the update and delete handlers and GetValuse read to
    ''' tell edit mode from add mode.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging

        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)

        upAddIn.Visible = True

        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value

        txtSearch.Text = ""

    End Sub


    ''' <summary>
    ''' Flips the direction when the same column is clicked again and starts a new column at
    ''' ascending. Trace: Name gives " ASC", Name again gives " DESC", then StatusName gives " ASC".
    ''' The leading space lets BindGrid join expression and direction into, for example, "Name
    ''' DESC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles Grd.Sorting
        If ViewState("sortExpr") = e.SortExpression Then
            If ViewState("sortExprType") Is Nothing = False Then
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
    ''' Re-queries the account's locations and returns a view sorted by the stored expression and
    ''' direction, or the table's default view when no column has been sorted yet.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView

        Try
            dt = objLocations.GetLocationDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch objException As Exception
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try

        If (ViewState("sortExpr") Is Nothing) = False Then

            dv = New DataView

            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If

        Return dv
    End Function

    ''' <summary>
    ''' Builds a filtered view from a fresh query and ignores any stored sort; the text is matched
    ''' anywhere in Name or StatusName, and the digits in it are matched against ID.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView

        Try
            dt = objLocations.GetLocationDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch objException As Exception
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        ' Non-digits are stripped and the rest parsed: "Main 12" gives "12" and numVal 12. Text
        ' with no digits, or a digit run too large for Integer, leaves numVal at 0, so the filter
        ' ends with ID in (0).
        Dim numSearch As String = strSearch
        Dim r As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[^0-9]")
        numSearch = r.Replace(numSearch, "")

        Dim numVal As Integer
        Integer.TryParse(numSearch, numVal)

        ' Brackets, asterisks and percent signs are wrapped in brackets so LIKE treats them
        ' literally, and single quotes are doubled for the filter literal: 50% becomes 50[%] and
        ' O'Neil becomes O''Neil.
        Dim strFilter As String = Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")

        ' For "Main 12" the filter reads Name LIKE '%Main 12%' Or StatusName LIKE '%Main 12%' Or
        ' ID in (12).
        dv.RowFilter = "Name LIKE '%" + strFilter + "%' Or StatusName LIKE '%" + strFilter + "%' Or ID in (" & numVal & ")"
        Return dv
    End Function


    ''' <summary>
    ''' Returns the form to add mode: empties the inputs, deselects the grid row, drops
    ''' ViewState("IDExpr") and shows only the add buttons. Setting the status selection to index 1
    ''' needs the radio list to hold at least two items.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtName.Text = ""
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True

        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub

    ''' <summary>
    ''' Fills the form from GetById; an ID of 0 shows as a blank box, the status is selected through
    ''' SetValuesStatus, and the update and delete buttons replace the save buttons.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objLocation = objLocations.GetById(strID)
        Catch objException As Exception
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtID.Text = IIf(objLocation.ID = 0, "", objLocation.ID)
        txtName.Text = objLocation.Name.ToString
        SetValuesStatus(objLocation.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False

        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The name is JavaScript-string-encoded before it goes into the confirm() text, so quotes
        ' in it cannot end the script string; returning the confirm result cancels the delete
        ' postback when the user declines.
        Dim strName As String = System.Web.HttpUtility.JavaScriptStringEncode(objLocation.Name)
        If Session("ses_Language_Culture") = "ru-RU" Then
            imgDelete.Attributes("onclick") = "javascript:return " + "confirm('Удалить Местоположение имени " + strName + " ?')"
        Else
            imgDelete.Attributes("onclick") = "javascript:return " + "confirm('Delete Location named " + strName + " ?')"
        End If

    End Sub

    ''' <summary>
    ''' Non-empty search text binds the filtered view and empty text falls back to the sorted or
    ''' default view; ClearValue then resets the form and the row selection.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()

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
    ''' Runs only when a row is selected: the stored record is reloaded first so GetValuse can
    ''' compare its current StatusId with the radio selection, then the form is copied in and saved,
    ''' the panel closed and the grid refreshed.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") Is Nothing = False Then

            Try
                objLocation = objLocations.GetById(ViewState("IDExpr").ToString())
            Catch objException As Exception
                Session("ses_objException") = objException
                Response.Redirect("ErrorPage.aspx")
            End Try

            ''True is passed because it is editing values
            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False

            ''Loading All Grid
            DataGrid()

            Grd.Focus()
        End If

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub


    ''' <summary>
    ''' Prepares add mode with a suggested ID one above what IDCheck returns for the account; if
    ''' IDCheck returns 7, the box shows 8.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        ClearValue()
        Dim iCustomerId As Integer
        iCustomerId = objLocations.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
        txtID.Text = iCustomerId.ToString

        upAddIn.Visible = True

    End Sub

    ''' <summary>
    ''' Deleting does not remove the row: SetStatusGUID assigns a fixed status to the selected
    ''' location and the returned object is saved. GetValuse is not called, so form edits are not
    ''' applied.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") Is Nothing = False Then
            Try
                '' Inactive ID
                objLocation = objLocations.SetStatusGUID(ViewState("IDExpr").ToString(), "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch objException As Exception
                Session("ses_objException") = objException
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            ClearValue()
            upAddIn.Visible = False

            ''Loading All Grid
            DataGrid()

            Grd.Focus()
        End If

    End Sub


    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        ''False is passed because it is adding
        GetValuse(False)
        SaveValues()
        ClearValue()
        upAddIn.Visible = False

        ''Loading All Grid
        DataGrid()

        Grd.Focus()

    End Sub

    ''' <summary>
    ''' Saves as an add, then keeps the panel open with a fresh suggested ID computed after the
    ''' save, so the next entry can follow at once.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click

        ''False is passed because it is adding
        GetValuse(False)
        SaveValues()
        ClearValue()
        Dim iCustomerId As Integer
        iCustomerId = objLocations.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
        txtID.Text = iCustomerId.ToString

        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form into objLocation; the mode comes from ViewState("IDExpr"). The edit branch
    ''' needs objLocation loaded by the caller, and a changed status makes SetStatusGUID replace
    ''' objLocation, which is why the dates, account, ID and name are set after that call. Dates are
    ''' converted to the employee's time zone.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") Is Nothing = False Then '' Edit Mode

            objLocation.LocationId = New Guid(ViewState("IDExpr").ToString)

            If objLocation.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                ''Calls the setstatus if statusId is changed
                objLocation = objLocations.SetStatusGUID(ViewState("IDExpr").ToString(), radStatus.SelectedItem.Value)
            End If

            objLocation.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objLocation.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else '' Add mode
            objLocation.StatusId = New Guid(radStatus.SelectedItem.Value)
            objLocation.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objLocation.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objLocation.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objLocation.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        ' A blank ID box stores 0; any other text is converted to the ID's type on assignment, so
        ' non-numeric text fails here.
        objLocation.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objLocation.Name = txtName.Text.ToString
    End Sub

    ''' <summary>
    ''' Only TTS.TSException is sent to ErrorPage.aspx; exceptions of other types propagate out of
    ''' the calling handler.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objLocations.Save(objLocation, False, True)
        Catch objException As TTS.TSException
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the table as HTML under a Word content type; the Unicode preamble marks the stream as
    ''' UTF-16 so non-Latin names survive. A new DataGrid bound to a fresh export query is rendered,
    ''' not Grd, so the grid's paging does not apply.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Response.ContentEncoding = System.Text.Encoding.Unicode
        Response.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())

        Using sw As New System.IO.StringWriter
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New System.Web.UI.WebControls.DataGrid
                Try
                    dg.DataSource = objLocations.GetLocationDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch objException As Exception
                    Session("ses_objException") = objException
                    Response.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)

                Response.Write(sw.ToString())
                ' Response.End stops page processing so nothing but the exported markup is sent.
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML export as btnWord_Click, served as an .xls attachment for Excel.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""

        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Response.ContentEncoding = System.Text.Encoding.Unicode
        Response.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())

        Using _StringWriter As New System.IO.StringWriter
            Using _hw As New System.Web.UI.HtmlTextWriter(_StringWriter)
                Dim dg As New System.Web.UI.WebControls.DataGrid
                Try
                    dg.DataSource = objLocations.GetLocationDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch objException As Exception
                    Session("ses_objException") = objException
                    Response.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(_hw)

                Response.Write(_StringWriter.ToString())

                Response.End()

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Builds the document through PDFform from the export table, renders it with MigraDoc and
    ''' writes the finished PDF bytes to the response.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"

        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Response.ContentEncoding = System.Text.Encoding.Unicode

        Dim _PdfPageEvent As New PDFform(objLocations.GetLocationDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin))
        Dim pdfDoc As MigraDocCore.DocumentObjectModel.Document = _PdfPageEvent.CreateDocument()
        pdfDoc.UseCmykColor = True
        Dim pdfRenderer As New MigraDocCore.Rendering.PdfDocumentRenderer(True)
        pdfRenderer.Document = pdfDoc
        pdfRenderer.RenderDocument()
        ' The PDF is saved into memory so its bytes can be written to the response in a single
        ' BinaryWrite.
        Dim stream As New System.IO.MemoryStream()
        pdfRenderer.PdfDocument.Save(stream, False)
        Response.BinaryWrite(stream.ToArray())
        Response.End()

    End Sub

    ''' <summary>
    ''' Writes CSV by hand: a header row of column names each followed by a comma, then one line per
    ''' record with every value quoted.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Response.ContentEncoding = System.Text.Encoding.Unicode
        Response.BinaryWrite(System.Text.Encoding.Unicode.GetPreamble())
        ' This local dt hides the page field, so the grid's table is left untouched.
        Dim dt As New DataTable
        Dim sb As New System.Text.StringBuilder()

        Try
            dt = objLocations.GetLocationDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch objException As Exception
            Session("ses_objException") = objException
            Response.Redirect("ErrorPage.aspx")
        End Try


        For k As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        sb.Append(vbCr & vbLf)

        For j As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                ' Embedded quotes are doubled, so Main "A" is written as "Main ""A""",; each line,
                ' like the header, ends with a trailing comma before CR LF.
                sb.Append("""" & dt.Rows(j)(k).ToString().Replace("""", """""") & """,")
            Next
            sb.Append(vbCr & vbLf)
        Next

        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()

    End Sub


End Class
