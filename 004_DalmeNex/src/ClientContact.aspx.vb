Imports System.Data
Imports System.Text
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports TTS
Partial Class ClientContact
    Inherits System.Web.UI.Page

#Region "Page Variable"
    ''' <summary>
    ''' Account-wide preferences for the signed-in employee, loaded on every request in Page_Load.
    ''' Only the grid page size is read from them, and only on the first load.
    ''' </summary>
    Private GeneralPreferences As New TTS.GeneralPreferences
    Private GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Contact being edited. SetValue fills it from the store, GetValuse overwrites it with the
    ''' form values and SaveValues persists it. Because a new page instance is built for each
    ''' request, it never carries over between postbacks.
    ''' </summary>
    Private objClientContact As New TTS.ClientContact
    Private objClientContacts As New TTS.ClientContacts
    Private objClient As New TTS.Client
    Private objClients As New TTS.Clients
    ''' <summary>
    ''' Client id from the query string. Every grid query, export and save filters or stamps
    ''' contacts with it, so it must be set in Page_Load before any handler runs.
    ''' </summary>
    Private strClientId As String = ""
    ''' <summary>
    ''' Passed to TTS.Utilities.GetStatus when building the status radio list. It stays True because
    ''' nothing on this page changes it.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared by DataGrid and both BindGrid overloads; each call replaces it with a fresh query
    ''' result. The CSV export declares its own local table with the same name, which hides this
    ''' one.
    ''' </summary>
    Private dt As New DataTable
    ''' <summary>
    ''' Columns for the on-screen grid, including ClientContactId, which is the key the selection
    ''' handlers read back through Grd.DataKeys. The status name is aliased to StatusName so the
    ''' search filter in BindGrid can match on it.
    ''' </summary>
    Private strField() As String = {"tblClientContact.ClientContactId", "tblClientContact.ID", "tblClientContact.FirstName", "tblClientContact.LastName", "tblClientContact.EmailAddress", "tblClientContact.Location", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns as the grid list minus ClientContactId, so the Word, Excel, PDF and CSV exports
    ''' do not show the internal key.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblClientContact.ID", "tblClientContact.FirstName", "tblClientContact.LastName", "tblClientContact.EmailAddress", "tblClientContact.Location", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The outer join keeps contacts whose StatusId has no matching status row; for those contacts
    ''' StatusName comes back empty.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblClientContact.StatusId = tblStatus.StatusId"}
#End Region

#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session object type is treated as not signed in, and the user is sent to the
        ' login page before anything else runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strClientId = Request.QueryString("ClientId")
        ' With no ClientId there is nothing to scope the page to, so the request ends with a plain
        ' message.
        If String.IsNullOrEmpty(strClientId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Try
            ' If the client lookup throws, the exception is stored in session for ErrorPage.aspx
            ' and the request is redirected there.
            objClient = objClients.GetById(strClientId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The client must belong to the same account as the signed-in employee. Otherwise the page
        ' stops, so a hand-edited ClientId cannot show another account's contacts.
        If objClient.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Headers use objClient.ClientName, so this call must come after the client is loaded.
        LoadTag()
        ' Registered on every request, including partial postbacks, so the client-side table setup
        ' runs again after each refresh of the grid.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        'System preferences
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Grid, breadcrumbs, menu and dropdowns are built only on the first request. Later
        ' postbacks rely on the controls keeping their items across requests.
        If Not IsPostBack Then
            'pagination
            Grd.PageSize = GeneralPreferences.PageSize.Size
            ' Breadcrumb trail. The second link repeats the ClientId so returning to this page
            ' keeps the same client.
            Dim tagNavigation As NavigationTag = CType(Page.FindControl("tagNavigation"), UserControl)
            With tagNavigation
                .AddLink("Client", "Client.aspx")
                .AddLink("Client Contact", "ClientContact.aspx?ClientId=" & strClientId)
            End With
            'menu header
            Dim tagMenu As MenuTag = CType(Page.FindControl("tagMenu"), UserControl)
            With tagMenu
                ' Fixed menu id that marks which menu entry is active. Its value is used as given.
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Clients"
            End With
            'Populate DataGrid
            DataGrid()
            'Status
            FillStatusRadioList()
            'Dropdown
            CountryDropDown()
            ' Loaded after the country list. At this point no row is selected, so
            ' ViewState("IDExpr") is Nothing and the fixed id branch of the department query is
            ' used.
            ClientDepartmentDropDown()
            'End Dropdown
        End If
        ' Hidden on every request, first load and postback alike.
        LabID.Visible = False
    End Sub
#End Region

#Region "Page Function"
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), UserControl)
        ' Applies the current user's file privileges through the start tags control before any of
        ' the other controls are configured.
        tagStartTags.SetFilePrivileges()

        'header
        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), UserControl)
        With tagHeader
            .strHeader = objClient.ClientName & " - Client Contacts"
        End With

        Dim tagForm As FormTagA = CType(Page.FindControl("tagFormA"), UserControl)
        With tagForm
            .strHeader = objClient.ClientName & " - Client Contact"
        End With

        Dim tagFormC As FormTagC = CType(Page.FindControl("tagFormC"), UserControl)
        With tagFormC
            .strHeader = objClient.ClientName & " - Client Contacts"
        End With
    End Sub

    Private Sub AutoGenerateID()
        ' IDCheck is asked for the account's current count, and the next display ID is that plus
        ' one. For example, a result of 41 puts 42 in txtID. Two users adding at once could both
        ' get the same number, because nothing here reserves it.
        Dim intCount As Integer = objClientContacts.IDCheck(Session("ses_objEmployee").AccountId.ToString)
        intCount = intCount + 1
        txtID.Text = intCount.ToString
    End Sub

    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim alist As New System.Collections.ArrayList
        Try
            ' If loading the statuses fails, the user goes to the error page and the radio list is
            ' left unbound.
            alist = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = alist
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' The first status is preselected for a fresh list. ClearValue later selects index 1
        ' instead, so the list needs at least two items or that call throws.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intCount As Integer = 0
        ' Linear scan matching the status id text against each radio value. If no value matches,
        ' the current selection is left unchanged.
        For intCount = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(intCount).Value Then
                radStatus.SelectedIndex = intCount
                Exit For
            End If
        Next
    End Sub

    Private Sub CountryDropDown()
        Dim objCountry As New TTS.Country
        Dim objCountrys As New TTS.Countrys
        Dim alCountrys As New ArrayList
        Try
            ' Country list with empty filters. Its CountryId values must parse as Guids, because
            ' DropDownValue converts the selected value with New Guid.
            alCountrys = objCountrys.GetCountrys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddCountry.DataSource = alCountrys
        ddCountry.DataValueField = "CountryId"
        ddCountry.DataTextField = "Name"
        ddCountry.DataBind()
    End Sub

    Private Sub SetCountryDropdown()
        ' Exits when no contact has been loaded (ClientContactId equals Nothing), so a blank form
        ' keeps the default country.
        If objClientContact.ClientContactId = Nothing Then
            Exit Sub
        End If
        Dim intCount As Integer = 0
        For intCount = 0 To ddCountry.Items.Count - 1
            ' Matches by the Guid's string form against the item value. A CountryId missing from
            ' the list leaves the selection unchanged.
            If objClientContact.CountryId.ToString = ddCountry.Items(intCount).Value Then
                ddCountry.SelectedIndex = intCount
                ddCountry.DataBind()
                Exit For
            End If
        Next
    End Sub

    Private Sub ClientDepartmentDropDown()
        Dim objClientDepartment As New TTS.ClientDepartment
        Dim objClientDepartments As New TTS.ClientDepartments
        Dim alist As New System.Collections.ArrayList
        Try
            ' Departments are scoped to this client and account. The eighth argument depends on
            ' ViewState("IDExpr"): with no selected row it passes a fixed id, and with a selected
            ' row it passes an empty string. The list can therefore differ between a blank form
            ' and an edit.
            alist = objClientDepartments.GetClientDepartments(True, "", 0, "", "", "", strClientId, IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddClientDepartment.DataSource = alist
        ddClientDepartment.DataValueField = "ClientDepartmentId"
        ddClientDepartment.DataTextField = "DepartmentName"
        ddClientDepartment.DataBind()
    End Sub


    Private Sub SetClientDepartmentDropdown()
        ' Same guard as the country list: without a loaded contact the department selection is
        ' left alone.
        If objClientContact.ClientContactId = Nothing Then
            Exit Sub
        End If
        Dim intCount As Integer = 0
        For intCount = 0 To ddClientDepartment.Items.Count - 1
            If objClientContact.ClientDepartmentId.ToString = ddClientDepartment.Items(intCount).Value Then
                ddClientDepartment.SelectedIndex = intCount
                ddClientDepartment.DataBind()
                Exit For
            End If
        Next
    End Sub

    Private Sub DataGrid()
        Try
            ' Full, unsorted and unfiltered list for this client and account, using the grid
            ' column set. This is called after each save, update and delete, so any sort or search
            ' in effect is dropped.
            dt = objClientContacts.GetClientContactDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strClientId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' The empty-state label is driven by the row count of the freshly loaded table.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Client Contact found)"
        End If
    End Sub

    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        ' Rebinds through the sorted overload, so paging keeps the current sort. It does not
        ' reapply a search, which is why the search box is cleared afterward.
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ' Changing page clears the edit form and selection, so the form never shows a contact from
        ' another page.
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The key is read from Grd.DataKeys for the new row. SetValue runs before IDExpr is
        ' stored, so the department reload inside it still sees the previous IDExpr value, or
        ' Nothing after ClearValue.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ' IDExpr marks edit mode. GetValuse, imgupdate and imgDelete all branch on it, and
        ' ClearValue resets it to Nothing.
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Sorting the same column again flips ASC and DESC, while a new column starts at ASC. If
        ' the same column arrives but no direction is stored, the direction stays empty and the
        ' DataView falls back to ascending.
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
        ' The data is reloaded and then sorted in memory through the DataView rather than in the
        ' query.
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ' Resorting clears the form and the search box, like paging does.
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objClientContacts.GetClientContactDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strClientId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' With a stored sort, a new view gets the column plus direction. The direction is stored
        ' with a leading space, so "LastName" and " DESC" make "LastName DESC". Without a stored
        ' sort, the table's default view is returned.
        If Not ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objClientContacts.GetClientContactDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strClientId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView
        dv.Table = dt
        ' A search ignores any stored sort order.
        dv.Sort = String.Empty
        Dim strNumeric As String = strSearch
        Dim objRegExNonNumeric As New System.Text.RegularExpressions.Regex("[^0-9]")
        ' All non-digits are stripped to get a number to match against ID. For example, "ab12c"
        ' gives "12", so rows with ID 12 also match.
        strNumeric = objRegExNonNumeric.Replace(strNumeric, "")
        Dim iNumeric As Integer
        ' TryParse leaves iNumeric at 0 when no digits remain or the digits overflow Integer, so
        ' the ID clause then tests for ID 0.
        Integer.TryParse(strNumeric, iNumeric)
        ' Escapes the RowFilter wildcard and bracket characters by wrapping each one in brackets,
        ' then doubles single quotes. For example, "50%" becomes "50[%]" and "O'Neil" becomes
        ' "O''Neil", so the input is matched literally inside the quoted LIKE pattern.
        Dim strFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]*%]", "[$0]").Replace("'", "''")
        ' A row matches when any text column contains the search text or the ID equals the number
        ' pulled from it. Matching is a contains test because the pattern is wrapped in % on both
        ' sides.
        dv.RowFilter = "FirstName LIKE '%" & strFilter & "%' Or LastName LIKE '%" & strFilter & "%' Or EmailAddress LIKE '%" & strFilter & "%' Or Location LIKE '%" & strFilter & "%' Or StatusName LIKE '%" & strFilter & "%' Or ID in (" & iNumeric & ")"
        Return dv
    End Function

    Private Sub ClearValue()
        txtID.Text = ""
        txtFirstName.Text = ""
        txtLastName.Text = ""
        txtEmailAddress.Text = ""
        txtAddress1.Text = ""
        txtAddress2.Text = ""
        ' The blank form defaults the country to the employee's own account country, not to the
        ' first item in the list.
        ddCountry.SelectedValue = Session("ses_objEmployee").Account.CountryId.ToString
        txtState.Text = ""
        txtCity.Text = ""
        txtZipCode.Text = ""
        txtTelephone1.Text = ""
        txtTelephone2.Text = ""
        txtFax.Text = ""
        ' Index -1 clears the department selection. DropDownValue still reads SelectedItem, so
        ' with items present a later save takes whatever item the control reports.
        ddClientDepartment.SelectedIndex = -1
        txtLocation.Text = ""
        ' A blank form preselects the second status in the list.
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        ' Clearing IDExpr takes the page out of edit mode, so the next GetValuse call treats the
        ' form as a new contact.
        ViewState("IDExpr") = Nothing
        ' Blank form shows the create buttons and hides update and delete. SetValue does the
        ' reverse.
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub

    Private Sub SetValue(ByVal strID As String)
        Try
            ' Loads the contact by its key. A lookup failure goes to the error page.
            objClientContact = objClientContacts.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The department list is rebuilt before the contact's department is selected, so the
        ' selection is made against current items.
        ClientDepartmentDropDown()
        ' An ID of 0 is shown as an empty box rather than "0".
        txtID.Text = IIf(objClientContact.ID = 0, "", objClientContact.ID)
        txtFirstName.Text = objClientContact.FirstName.ToString
        txtLastName.Text = objClientContact.LastName.ToString
        txtEmailAddress.Text = objClientContact.EmailAddress.ToString
        txtAddress1.Text = objClientContact.Address1.ToString
        txtAddress2.Text = objClientContact.Address2.ToString
        SetCountryDropdown()
        txtState.Text = objClientContact.State.ToString
        txtCity.Text = objClientContact.City.ToString
        txtZipCode.Text = objClientContact.ZipCode.ToString
        txtTelephone1.Text = objClientContact.Telephone1.ToString
        txtTelephone2.Text = objClientContact.Telephone2.ToString
        txtFax.Text = objClientContact.Fax.ToString
        SetClientDepartmentDropdown()
        txtLocation.Text = objClientContact.Location.ToString
        SetValuesStatus(objClientContact.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The confirm text uses JavaScriptStringEncode so quotes or other special characters in
        ' the name cannot break the onclick script.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ClientContact named " & HttpUtility.JavaScriptStringEncode(objClientContact.FirstName & " " & objClientContact.LastName) & " ?')"
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty search box falls back to the sorted, unfiltered view, while non-empty text uses
        ' the filtered overload.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ' Searching leaves the text in the box but clears the form and any selection.
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Client.aspx")
    End Sub

    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        ' Without a selected row there is nothing to update, so the click does nothing.
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' The contact is reloaded from the store first, so any field the form does not set
                ' keeps its stored value when GetValuse overlays the form values.
                objClientContact = objClientContacts.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            ' The grid is rebuilt from the store after saving, which also drops any active sort or
            ' search.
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
        ' ClearValue must run first because it blanks txtID, and AutoGenerateID then writes the
        ' next number into it.
        AutoGenerateID()
        upAddIn.Visible = True
    End Sub

    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                ' The row is not removed. SetStatusGUID applies a fixed status id, and the object
                ' it returns is what SaveValues persists.
                objClientContact = objClientContacts.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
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

    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click
        ' GetValuse picks the new or edit path from ViewState("IDExpr"), so Save acts as an update
        ' if a row is still selected.
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        ' Same as Save, except the panel stays open and a fresh ID is prefilled for the next
        ' contact.
        GetValuse()
        SaveValues()
        ClearValue()
        AutoGenerateID()
        DataGrid()
    End Sub

    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        ' In edit mode the key comes from IDExpr. If the chosen status differs from the stored
        ' one, SetStatusGUID replaces objClientContact with the object it returns, and only the
        ' modification stamp is set here. New contacts get status, status-change, creator and
        ' creation stamps instead.
        If Not ViewState("IDExpr") Is Nothing Then
            objClientContact.ClientContactId = New Guid(ViewState("IDExpr").ToString)
            If objClientContact.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objClientContact = objClientContacts.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Timestamps are the server's current time converted into the employee's configured
            ' time zone. An unknown zone id makes FindSystemTimeZoneById throw.
            objClientContact.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objClientContact.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objClientContact.StatusId = New Guid(radStatus.SelectedItem.Value)
            objClientContact.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objClientContact.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objClientContact.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        ' The account, form fields and client are copied in both modes. This overwrites whatever
        ' SetStatusGUID or the reload returned, so the form is the source for every field listed.
        objClientContact.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' An empty box stores 0. Other text is converted implicitly to the ID's type.
        objClientContact.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objClientContact.FirstName = txtFirstName.Text.ToString
        objClientContact.LastName = txtLastName.Text.ToString
        objClientContact.EmailAddress = txtEmailAddress.Text.ToString
        objClientContact.Address1 = txtAddress1.Text.ToString
        objClientContact.Address2 = txtAddress2.Text.ToString
        objClientContact.CountryId = DropDownValue(ddCountry)
        objClientContact.State = txtState.Text.ToString
        objClientContact.City = txtCity.Text.ToString
        objClientContact.ZipCode = txtZipCode.Text.ToString
        objClientContact.Telephone1 = txtTelephone1.Text.ToString
        objClientContact.Telephone2 = txtTelephone2.Text.ToString
        objClientContact.Fax = txtFax.Text.ToString
        objClientContact.ClientDepartmentId = DropDownValue(ddClientDepartment)
        objClientContact.Location = txtLocation.Text.ToString
        objClientContact.ClientId = New Guid(strClientId)
    End Sub

    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        ' An empty dropdown yields a default Guid instead of failing on a missing SelectedItem.
        Dim g As New Guid
        If dd.Items.Count > 0 Then
            g = New Guid(dd.SelectedItem.Value)
        End If
        Return g
    End Function

    Private Sub SaveValues()
        Try
            ' Only TTS.TSException goes to the error page. Any other exception from Save is not
            ' caught here.
            objClientContacts.Save(objClientContact, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

#End Region

    Private Sub btnWord_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        ' Writes straight to the current response, replacing the page output with the exported
        ' file.
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        ' The file is the HTML of a rendered DataGrid served with a Word content type and a .doc
        ' name.
        response.ContentType = "application/vnd.ms-word "
        ''Setting the content disposition. 
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        '    'Get the Current Page's 
        '    'HtmlTextWriter with the help of stringwriter

        Using sw As System.IO.StringWriter = New System.IO.StringWriter()
            Using hw As System.Web.UI.HtmlTextWriter = New System.Web.UI.HtmlTextWriter(sw)

                'Create a Datagrid which will contain the data to be exported. 
                Dim DgExport As System.Web.UI.WebControls.DataGrid = New System.Web.UI.WebControls.DataGrid()

                '     'Set the datasource of the datagrid which will be 

                ''the datatable which we wish to export. 
                Try
                    ' The export always takes every contact for the client, ignoring any grid
                    ' paging, sort or search. It uses the column set without ClientContactId.
                    DgExport.DataSource = objClientContacts.GetClientContactDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strClientId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                '        'Bind the datagrid. 
                DgExport.DataBind()
                '        'Render the datagrid. 
                DgExport.RenderControl(hw)

                response.Write(sw.ToString())

                ' Ends the request so the normal page markup is not appended after the exported
                ' HTML.
                response.End()

            End Using

        End Using
    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        '    'To Export all pages
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        ' Same HTML table as the Word export, served as an Excel type with an .xls name.
        response.ContentType = "application/vnd.ms-excel"
        ''Setting the content disposition. 
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        '    'Get the Current Page's 
        '    'HtmlTextWriter with the help of stringwriter

        Using sw As System.IO.StringWriter = New System.IO.StringWriter()
            Using hw As System.Web.UI.HtmlTextWriter = New System.Web.UI.HtmlTextWriter(sw)

                'Create a Datagrid which will contain the data to be exported. 
                Dim DgExport As System.Web.UI.WebControls.DataGrid = New System.Web.UI.WebControls.DataGrid()

                '     'Set the datasource of the datagrid which will be 

                ''the datatable which we wish to export. 
                Try
                    DgExport.DataSource = objClientContacts.GetClientContactDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strClientId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                '        'Bind the datagrid. 
                DgExport.DataBind()
                '        'Render the datagrid. 
                DgExport.RenderControl(hw)

                response.Write(sw.ToString())

                ' Ending here keeps the page's own markup out of the spreadsheet.
                response.End()

            End Using
        End Using

    End Sub

    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        '    'To Export all pages
        Dim response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        ''Setting the content disposition. 
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        '    'Get the Current Page's 
        '    'HtmlTextWriter with the help of stringwriter

        Using sw As System.IO.StringWriter = New System.IO.StringWriter()
            Using hw As System.Web.UI.HtmlTextWriter = New System.Web.UI.HtmlTextWriter(sw)

                'Create a Datagrid which will contain the data to be exported. 
                Dim DgExport As System.Web.UI.WebControls.DataGrid = New System.Web.UI.WebControls.DataGrid()

                '     'Set the datasource of the datagrid which will be 

                ''the datatable which we wish to export. 
                Try
                    DgExport.DataSource = objClientContacts.GetClientContactDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strClientId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                '        ''Bind the datagrid. 
                DgExport.DataBind()
                '        'Render the datagrid. 
                DgExport.RenderControl(hw)

                ' The grid's rendered HTML is fed to iTextSharp's HTMLWorker to build the PDF.
                Dim sr As StringReader = New StringReader(sw.ToString())

                ' A4 page with 10-point left, right and top margins and no bottom margin.
                Dim doc As Document = New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)

                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(doc)

                ' The writer streams straight into the response, so it must be attached before
                ' doc.Open.
                PdfWriter.GetInstance(doc, response.OutputStream)

                doc.Open()

                htmlparser.Parse(sr)

                ' Closing the document writes out the PDF. It must happen before response.End, or
                ' the file is cut short.
                doc.Close()

                response.End()

            End Using
        End Using

    End Sub

    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        ' Buffering holds the whole CSV until the Flush at the end.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' This local table hides the page-level dt, so the export does not disturb the grid's
        ' data.
        Dim dt As New DataTable

        '     'Set the datasource of the datagrid which will be 

        ''the datatable which we wish to export. 
        Try
            dt = objClientContacts.GetClientContactDataTable(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", strClientId, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' '   'Local Variable Declaration 
        Dim sb As StringBuilder = New StringBuilder()
        '    'Add the Headers of the CSV file in String builder 
        For k As Integer = 0 To dt.Columns.Count - 1
            ' Column names are written as they are, without CsvField quoting, and every field in a
            ' row, the last one included, is followed by a comma.
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        '    'Add line break in String builder. 
        sb.Append(vbCr & vbLf)
        '    'Loop through the Data table Rows 
        For i As Integer = 0 To dt.Rows.Count - 1

            ' Each cell goes through CsvField, and each row ends with CR LF.
            For k As Integer = 0 To dt.Columns.Count - 1
                '        'Pick each cell value and add to String builder 

                sb.Append(CsvField(dt.Rows(i)(k).ToString()) + ","c)

            Next
            '        'Add Line break at the end of each Row of the datatable. 
            sb.Append(vbCr & vbLf)
        Next
        '    'Output the CSV file. 
        Response.Output.Write(sb.ToString())

        '    'End the response. 
        Response.Flush()
        ' Flush sends the buffered CSV before End stops the rest of the page from rendering.
        Response.End()
    End Sub

    Private Function CsvField(ByVal value As String) As String
        ' A field is quoted only when it contains a comma, quote, CR or LF, and inner quotes are
        ' doubled. For example, a,b becomes "a,b", 5"x becomes "5""x", and plain text passes
        ' through unchanged.
        If value.IndexOfAny(New Char() {","c, """"c, ChrW(13), ChrW(10)}) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

End Class
