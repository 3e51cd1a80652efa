' Code-behind for the client maintenance page. It lists the signed-in account's clients in a grid
' that can be paged, sorted and searched, and edits one client at a time in an entry panel. It
' also exports the list as Word, Excel, PDF or CSV downloads. The key of the selected row is kept
' in ViewState("IDExpr") across postbacks; that value makes GetValuse update rather than insert,
' and it changes the currency lookup filter. Saving always runs GetValuse, then SaveValues, then
' ClearValue, then rebinds the grid. With "wizard=true" in the query string, the page shows only
' the entry panel and a wizard save that goes on to the project page.
Imports System.Data
Imports System.Drawing
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.IO
Imports System.Text
Imports LumenWorks.Framework.IO.Csv

Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text
Imports TTS
Imports System.Text.RegularExpressions

Public Class Client
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load on every request by the preferences fetched for the session's account;
    ''' this page reads only the page size from it.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Client being edited in the current request. It is loaded by SetValue or imgupdate_Click,
    ''' filled from the form by GetValuse and written by SaveValues. A new page instance exists per
    ''' request, so it does not carry over between postbacks.
    ''' </summary>
    Dim objClient As New TTS.Client
    Dim objClients As New TTS.Clients
    ''' <summary>
    ''' Passed to Utilities.GetStatus when the status list is built; nothing in this page changes
    ''' it, so it is always True here.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared result table that DataGrid and both BindGrid overloads refill on each call.
    ''' BillingRateCurrencyDropDown and btnCSV_Click declare their own local dt, which hides this
    ''' one.
    ''' </summary>
    Private dt As New DataTable

    ''' <summary>
    ''' Column list for the grid query. The aliases Country and StatusName, and the column names
    ''' ClientName, EmailAddress, Telephone1 and ID, are what the search RowFilter and sort
    ''' expressions refer to, so renaming any of them breaks search or sorting.
    ''' </summary>
    Private strField() As String = {"tblClient.ClientId", "tblClient.ID", "tblClient.ClientName", "tblClient.EmailAddress", "tblCountry.Name as Country", "tblClient.Telephone1", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns minus ClientId, used by every export so the key column never appears in a
    ''' downloaded file.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblClient.ID", "tblClient.ClientName", "tblClient.EmailAddress", "tblCountry.Name as Country", "tblClient.Telephone1", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Left outer joins keep clients whose country or status has no matching row; such rows get
    ''' empty Country or StatusName values instead of being dropped.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblCountry on tblClient.CountryId = tblCountry.CountryId", " LEFT OUTER JOIN tblStatus on tblClient.StatusId = tblStatus.StatusId"}


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session object type means nobody is signed in, so the user is sent to the
        ' login page before any session value below is dereferenced.
        If session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on every request, postbacks included, so header text and file privileges are set
        ' again each time.
        LoadTag()
        ' Registered on every request so the client-side table setup runs again after each render,
        ' including partial updates.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(session("ses_objEmployee").AccountId.ToString())
        If Not (IsPostBack) Then
            ' Applied only on the first load; after that the grid keeps its page size through its
            ' own view state.
            Grd.PageSize = GeneralPreferences.PageSize().Size
            With CType(Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("Client", "Client.aspx")
            End With
            With CType(Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Clients"
            End With
            ' Order matters: the country and currency lists must be bound before
            ' TransformationToWizard runs, because ClearValue sets their SelectedValue and needs
            ' items to select.
            DataGrid()
            FillStatusRadioList()
            CountryDropDown()
            BillingRateCurrencyDropDown()
            '****************************************************************
            '   Used to Transform into wizard format
            '****************************************************************
            If Request.QueryString("wizard") = "true" Then
                ' Runs after all lookups are bound, since it calls ClearValue.
                TransformationToWizard()
            End If
        End If
        ' Hidden on every request, whatever branch ran above.
        LabID.Visible = False
    End Sub
    ''' <summary>
    ''' Switches the page into wizard layout. It hides the grid, search, navigation and export
    ''' controls, leaves only the entry panel with its wizard save button, and pre-fills the next
    ''' client number.
    ''' </summary>
    Private Sub TransformationToWizard()
        upGrid.Visible = False
        upSearch.Visible = False
        upAddIn.Visible = True
        btnSaveMore.Visible = False
        btnAdd.Visible = False
        btnback.Visible = False
        btnCancel.Visible = False
        imgDelete.Visible = False
        imgSave.Visible = False
        imgupdate.Visible = False
        btnWizardSave.Visible = True
        btnCSV.Visible = False
        btnWord.Visible = False
        btnExcel.Visible = False
        btnPDF.Visible = False

        ' Next number is one above what IDCheck returns for the account, e.g. 41 gives 42.
        Dim intID As Integer = objClients.IDCheck(session("ses_objEmployee").AccountId.ToString()) + 1

        txtID.Text = intID.ToString()

        ' In wizard mode ClearValue skips the block that blanks txtID, so the number set just
        ' above survives.
        ClearValue()
    End Sub


    '************************************************
    ' Loading Common tags of aspx page into to it.
    '************************************************
    Private Sub LoadTag()
        With CType(Page.FindControl("tagStartTags"), StartTags)
            .SetFilePrivileges()
        End With
        With CType(Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = "Clients"
        End With
        With CType(Page.FindControl("tagFormA"), FormTagA)
            .strHeader = "Client"
        End With
        '****************************************************************
        '   Used to Transform into wizard format
        '****************************************************************
        If Not (Request.QueryString("wizard") = "true") Then

            With CType(Page.FindControl("tagFormC"), FormTagC)
                .strHeader = "Clients"
            End With

        End If

    End Sub

    '*************************************************
    ' to fill radstatus button list
    '*************************************************
    Private Sub FillStatusRadioList()
        ' Fills the status radio list. If fetching fails, the exception is stored in session for
        ' the error page and Response.Redirect ends the request, so the binding lines are never
        ' reached with bad data.
        Dim objStatus As New TTS.Status
        Dim arrstatus As New ArrayList
        Try
            arrstatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = arrstatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Index 0 is chosen here, but ClearValue later moves the default to index 1.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    '*************************************************
    ' set Status radiobutton list according to selected value
    '*************************************************
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        ' Linear scan that compares the status key string with each item value. When nothing
        ' matches, the previous selection is left as it is.
        Dim intLooper As Integer = 0
        For intLooper = 0 To radStatus.Items.Count - 1
            If (strStatusId = radStatus.Items(intLooper).Value) Then
                radStatus.SelectedIndex = intLooper
                Exit For
            End If
        Next
    End Sub

    '*************************************************
    ' fill ddCountry dropdown list
    '*************************************************
    Private Sub CountryDropDown()

        ' Binds countries with CountryId as value and Name as text. ClearValue needs the account's
        ' CountryId to be among these values, because setting SelectedValue to a value that is not
        ' in the list throws ArgumentOutOfRangeException.
        Dim objCountry As New TTS.Country
        Dim objCountrys As New TTS.Countrys
        Dim arrCountry As New ArrayList

        Try
            arrCountry = objCountrys.GetCountrys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddCountry.DataSource = arrCountry
        ddCountry.DataValueField = "CountryId"
        ddCountry.DataTextField = "Name"
        ddCountry.DataBind()
    End Sub
    '*************************************************
    ' set Country dropdownlist according to value
    '*************************************************
    Private Sub SetCountryDropdown()
        ' A Guid compared with Nothing tests for Guid.Empty, so this only runs once a stored
        ' client is loaded. Matching uses Guid.ToString's lowercase hyphenated form, so item
        ' values must be in that same form.
        If objClient.ClientId <> Nothing Then
            Dim intLooper As Integer = 0
            For intLooper = 0 To ddCountry.Items.Count - 1
                If (objClient.CountryId.ToString() = ddCountry.Items(intLooper).Value) Then
                    ddCountry.SelectedIndex = intLooper
                    ddCountry.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    '*************************************************
    ' fill billigrate currency dropdown list
    '*************************************************
    Private Sub BillingRateCurrencyDropDown()
        ' Only the currency key and its symbol are fetched. The inner join drops any rate whose
        ' currency row is missing.
        Dim strCurrencyExchangeRateField() As String = {"tblCurrencyExchangeRate.CurrencyId", "tblCurrency.Symbol"}
        Dim strCurrencyExchangeRateJoin() As String = {" inner join tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId "}
        Dim dt As New DataTable
        Dim objCurrencyExchangeRate As New TTS.CurrencyExchangeRates
        Try
            ' Positional arguments pass the account's currency and account id. The IIf passes a
            ' fixed key when no client is selected (IDExpr is Nothing) and an empty string when
            ' one is, so the set of currencies differs between adding and editing. For the editing
            ' form to apply, callers must set IDExpr before calling this.
            dt = objCurrencyExchangeRate.GetCurrencyExchangeRateDataTable(True, , , , , , , _
                                                              session("ses_objEmployee").Account.CurrencyId.ToString(), _
                                                              IIf(Me.ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), _
                                                              , , , , , _
                                                              session("ses_objEmployee").AccountId.ToString(), _
                                                              , , , , strCurrencyExchangeRateField, strCurrencyExchangeRateJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddBillingRateCurrency.DataSource = dt
        ddBillingRateCurrency.DataValueField = "CurrencyId"
        ddBillingRateCurrency.DataTextField = "Symbol"
        ddBillingRateCurrency.DataBind()
    End Sub
    '*************************************************
    ' set Billing rate currency dropdown list of according value value
    '*************************************************
    Private Sub SetBillingRateCurrencyDropdown()
        ' Same pattern as SetCountryDropdown: acts only for a loaded client and matches on the
        ' Guid's string form.
        If objClient.ClientId <> Nothing Then
            Dim intLooper As Integer = 0
            For intLooper = 0 To ddBillingRateCurrency.Items.Count - 1
                If (objClient.BillingRateCurrencyId.ToString() = ddBillingRateCurrency.Items(intLooper).Value) Then
                    ddBillingRateCurrency.SelectedIndex = intLooper
                    ddBillingRateCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub


    '*************************************************'
    '           Base Table used Escalated Procedures    '
    '*************************************************'

    'fill gridview
    Private Sub DataGrid()
        ' Binds the unfiltered table straight to the grid, so any sort chosen in Grd_Sorting is
        ' not applied here; BindGrid() is the sorted path. Called after every save or delete to
        ' show the stored state.
        Try
            dt = objClients.GetClientDataTable(True, , , , , , , , , , _
                , , , , , , , , , , _
                , , , , session("ses_objEmployee").AccountId.ToString(), , , , strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' Row count cannot be negative, so this is the empty case, which shows the "No Client
        ' found" label.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Client found)"

        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    'index changing of gridview
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        ' Rebinds through BindGrid() so the current sort is kept. Because no search text is
        ' passed, paging after a search shows the full list again, and the search box is cleared
        ' to match.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    'selected index changing of gridview
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' Records the selected row's key. e.NewSelectedIndex indexes the rows of the current page,
        ' which is what DataKeys holds.
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        ' Runs after IDExpr is set so the currency list is built in its editing form.
        BillingRateCurrencyDropDown()

        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        txtSearch.Text = ""
    End Sub

    'sorting of gridview
    Private Sub Grd_Sorting(sender As Object, e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        ' Toggles direction when the same column is clicked again. Example: ClientName clicked
        ' three times gives " ASC", " DESC", " ASC"; clicking Country next resets it to " ASC". On
        ' the first click sortExpr is Nothing, which compares as an empty string and so takes the
        ' Else branch.
        If ViewState("sortExpr") = e.SortExpression Then
            If ViewState("sortExprType") IsNot Nothing Then
                If ViewState("sortExprType") = " DESC" Then
                    ViewState("sortExprType") = " ASC"
                ElseIf ViewState("sortExprType") = " ASC" Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If

        Else
            ' Leading space is needed because BindGrid joins the type directly to the column name,
            ' e.g. "ClientName ASC".
            ViewState("sortExprType") = " ASC"
        End If
        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    'bind gridview
    Private Function BindGrid() As System.Data.DataView
        ' Refetches the account's clients and, when a sort has been chosen, returns a DataView
        ' sorted by the stored column and direction. Otherwise it returns the table's default
        ' view. The sort column must exist in the fetched table, which is why the aliases in
        ' strField matter.
        Dim dvProcess As New DataView
        Try
            dt = objClients.GetClientDataTable(True, , , , , , , , , , _
                , , , , , , , , , , _
                , , , , session("ses_objEmployee").AccountId.ToString(), , , , strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            dvProcess = New DataView
            dvProcess.Table = dt
            dvProcess.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dvProcess = dt.DefaultView
        End If
        Return dvProcess
    End Function

    'bind gridview with string parameter(seacrh)
    Private Function BindGrid(ByVal strSearch As String) As System.Data.DataView
        Dim dvProcess As New DataView
        Try
            dt = objClients.GetClientDataTable(True, , , , , , , , , , _
                , , , , , , , , , , _
                , , , , session("ses_objEmployee").AccountId.ToString(), , , , strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dvProcess = New DataView
        dvProcess.Table = dt
        dvProcess.Sort = String.Empty

        Dim pattern As String = strSearch
        ' Keeps only the digits for the ID test, e.g. "AB-12x3" becomes "123" and matches ID 123.
        Dim rgx As Regex = New Regex("[^0-9]")
        pattern = rgx.Replace(pattern, "")
        Dim intCheck As Integer

        ' A term with no digits gives an empty string, and one too long for Int32 (e.g.
        ' "12345678901") fails to parse; both leave intCheck at 0, so the filter becomes "ID
        ' in(0)".
        Int32.TryParse(pattern, intCheck)

        ' The same escaped term is used in every LIKE clause; the integer needs no escaping.
        Dim strLike As String = EscapeLikeValue(strSearch)
        dvProcess.RowFilter = "ClientName LIKE '%" & strLike & "%' Or EmailAddress LIKE '%" & strLike & "%'  Or Telephone1 LIKE '%" & strLike & "%' Or StatusName LIKE '%" & strLike & "%'  Or Country LIKE '%" & strLike & "%' Or ID in(" & intCheck & ")"
        Return dvProcess
    End Function

    'escape a value for use inside a LIKE pattern of a row filter
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        ' Makes user text literal inside a RowFilter LIKE pattern. Single quotes are doubled so
        ' the string literal stays closed, e.g. "O'Neil" becomes "O''Neil". Bracket and wildcard
        ' characters are wrapped in brackets, e.g. "50%" becomes "50[%]".
        Dim sbValue As New StringBuilder
        For Each chValue As Char In strValue
            Select Case chValue
                Case "'"c
                    sbValue.Append("''")
                Case "["c, "]"c, "*"c, "%"c
                    sbValue.Append("[").Append(chValue).Append("]")
                Case Else
                    sbValue.Append(chValue)
            End Select
        Next
        Return sbValue.ToString()
    End Function
    '*************************************************
    ' cleared all values
    '*************************************************
    Private Sub ClearValue()
        ' Resets the entry form to "new client" defaults. Country and currency default to the
        ' account's own values, which must exist in the bound lists. Clearing IDExpr is what makes
        ' the next GetValuse insert rather than update.
        txtClientName.Text = ""
        txtClientNick.Text = ""
        txtEmailAddress.Text = ""
        txtAddress1.Text = ""
        txtAddress2.Text = ""
        ddCountry.SelectedValue = session("ses_objEmployee").Account.CountryId.ToString()
        ddBillingRateCurrency.SelectedValue = session("ses_objEmployee").Account.CurrencyId.ToString()
        txtState.Text = ""
        txtCity.Text = ""
        txtZipcode.Text = ""
        txtTelephone1.Text = ""
        txtTelephone2.Text = ""
        txtFax.Text = ""
        txtDefaultBillingRate.Text = ""
        txtWebsite.Text = ""
        txtDescription.Text = ""
        ' Defaults the status to the second list item, which requires at least two statuses to be
        ' bound.
        radStatus.SelectedIndex = 1
        ' Removes the grid highlight so it matches the cleared IDExpr.
        Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing

        '****************************************************************
        '   If Not wizard Format then it set true
        '****************************************************************
        If Not (Request.QueryString("wizard") = "true") Then
            imgSave.Visible = True
            btnSaveMore.Visible = True
            ddBillingRateCurrency.Enabled = True
            imgDelete.Visible = False
            imgupdate.Visible = False
            txtID.Text = ""
        End If


    End Sub
    '*************************************************
    ' set all controls according to data object
    '*************************************************
    Private Sub SetValue(ByVal strID As String)
        ' Loads a stored client into the form and switches the buttons to edit mode. The caller
        ' must set IDExpr first so the currency list is built in its editing form.
        BillingRateCurrencyDropDown()
        ddBillingRateCurrency.Enabled = True


        Try
            objClient = objClients.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' IIf evaluates both branches. A zero number (the Integer value of Nothing) shows as a
        ' blank box rather than "0".
        txtID.Text = IIf(objClient.ID = Nothing, "", objClient.ID)

        txtClientName.Text = objClient.ClientName.ToString()
        txtClientNick.Text = objClient.ClientNick.ToString()
        txtEmailAddress.Text = objClient.EmailAddress.ToString()
        txtAddress1.Text = objClient.Address1.ToString()
        txtAddress2.Text = objClient.Address2.ToString()
        SetCountryDropdown()
        txtState.Text = objClient.State.ToString()
        txtCity.Text = objClient.City.ToString()
        txtZipcode.Text = objClient.Zipcode.ToString()
        txtTelephone1.Text = objClient.Telephone1.ToString()
        txtTelephone2.Text = objClient.Telephone2.ToString()
        txtFax.Text = objClient.Fax.ToString()
        ' Same blank-for-zero rule for the default billing rate.
        txtDefaultBillingRate.Text = IIf(objClient.DefaultBillingRate = Nothing, "", objClient.DefaultBillingRate)
        txtWebsite.Text = objClient.Website.ToString()
        txtDescription.Text = objClient.Description.ToString()
        SetValuesStatus(objClient.StatusId.ToString())
        imgSave.Visible = False
        ' Must run after objClient is loaded, since it matches the client's currency key.
        SetBillingRateCurrencyDropdown()
        btnSaveMore.Visible = False

        imgDelete.Visible = True
        imgupdate.Visible = True
        ' JavaScriptStringEncode escapes quotes in the name, so e.g. "O'Neil" does not end the
        ' script string early. Returning the confirm result cancels the postback when the user
        ' declines.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Client named " + HttpUtility.JavaScriptStringEncode(objClient.ClientName) + " ?')"
    End Sub
    '*************************************************'
    '           end Base Table used Escalated Procedures    '
    '*************************************************'

    '*************************************************
    ' search button click event
    '*************************************************
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty box falls back to the full list with the current sort.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)

        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ' Any open edit is discarded after searching.
        ClearValue()

    End Sub

    '*************************************************
    ' back button click event
    '*************************************************
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    '*************************************************
    ' update data object selected from gridview
    '*************************************************
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        ' Does nothing unless a row is selected. The stored client is reloaded first so that
        ' GetValuse overlays the form values on current data, then the client is saved. ClearValue
        ' must come after SaveValues because it clears the IDExpr that GetValuse relies on.
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                objClient = objClients.GetById(Me.ViewState("IDExpr").ToString())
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
    '*************************************************
    ' cancel buttona click event to clear controls
    '*************************************************
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub
    '*************************************************
    ' add button click event
    '*************************************************
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' ClearValue runs first because outside wizard mode it blanks txtID; doing it after would
        ' erase the number set below.
        ClearValue()

        ' Next number is IDCheck plus one, e.g. 7 gives 8.
        Dim intID As Integer = objClients.IDCheck(session("ses_objEmployee").AccountId.ToString()) + 1
        txtID.Text = intID.ToString()

        upAddIn.Visible = True

    End Sub

    '*************************************************
    ' delete data object
    '*************************************************
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        ' Deletes the selected client together with its child records for the account, then resets
        ' the form, hides the panel and rebinds the grid.
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                objClients.DeleteClientAndChildRecord(Me.ViewState("IDExpr").ToString, session("ses_objEmployee").AccountId.ToString)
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
    '*************************************************
    ' save data object
    '*************************************************
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        ' Add path: with no row selected, IDExpr is Nothing, so GetValuse fills creation fields.
        GetValuse()
        SaveValues()
        ClearValue()

        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
        Dim strPrevious As String = ""
        strPrevious = Request.QueryString("Re")
        ' Follows the "Re" return target only when it is one or more word-character or hyphen
        ' segments joined by slashes, e.g. "Project" or "admin/Task". Anything with a colon, dot
        ' or leading slash is rejected, and ".aspx" is appended. An empty value equals Nothing
        ' here and is skipped.
        If strPrevious <> Nothing AndAlso Regex.IsMatch(strPrevious, "^[\w\-]+(/[\w\-]+)*$") Then
            Response.Redirect(strPrevious & ".aspx")
        End If
    End Sub
    '*************************************************
    ' save & more button click event will save and clear controls
    '*************************************************
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        ' Saves and keeps the panel open for another entry.
        GetValuse()
        SaveValues()
        ClearValue()
        ' The next number is read after the save, so IDCheck runs once the new client has been
        ' stored.
        Dim intID As Integer = objClients.IDCheck(session("ses_objEmployee").AccountId.ToString()) + 1
        txtID.Text = intID.ToString()
        DataGrid()

    End Sub

    '*************************************************
    ' get value in data objecy from controls
    '*************************************************
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        ' IDExpr decides the branch. When it is set, the form updates the selected client and
        ' stamps modification data; when it is Nothing, it stamps creation data for a new client.
        If Me.ViewState("IDExpr") IsNot Nothing Then
            objClient.ClientId = New Guid(Me.ViewState("IDExpr").ToString())
            ' When the chosen status differs, objClient is replaced by what SetStatusGUID returns.
            ' The lines below then write the form values onto that returned object.
            If objClient.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objClient = objClients.SetStatusGUID(Me.ViewState("IDExpr").ToString(), radStatus.SelectedItem.Value)
            End If
            ' Server local time is converted to the employee's time zone. FindSystemTimeZoneById
            ' throws TimeZoneNotFoundException for an unknown id.
            objClient.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(session("ses_objEmployee").Timezone.TimeZoneValue))
            objClient.ModifyById = New Guid(session("ses_objEmployee").EmployeeId.ToString())
        Else
            ' Only new clients get a status change date here; on edit, status changes go through
            ' SetStatusGUID.
            objClient.StatusId = New Guid(radStatus.SelectedItem.Value)
            objClient.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(session("ses_objEmployee").Timezone.TimeZoneValue))
            objClient.CreatedById = New Guid(session("ses_objEmployee").EmployeeId.ToString())
            objClient.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(session("ses_objEmployee").Timezone.TimeZoneValue))

        End If
        objClient.AccountId = New Guid(session("ses_objEmployee").AccountId.ToString())
        ' A blank box stores 0; otherwise the text is converted implicitly by the assignment.
        objClient.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objClient.ClientName = txtClientName.Text.ToString()
        objClient.ClientNick = txtClientNick.Text.ToString()
        objClient.EmailAddress = txtEmailAddress.Text.ToString()
        objClient.Address1 = txtAddress1.Text.ToString()
        objClient.Address2 = txtAddress2.Text.ToString()
        objClient.CountryId = DropDownValue(ddCountry)
        objClient.BillingRateCurrencyId = DropDownValue(ddBillingRateCurrency)

        objClient.State = txtState.Text.ToString()
        objClient.City = txtCity.Text.ToString()
        objClient.Zipcode = txtZipcode.Text.ToString()
        objClient.Telephone1 = txtTelephone1.Text.ToString()
        objClient.Telephone2 = txtTelephone2.Text.ToString()
        objClient.Fax = txtFax.Text.ToString()
        ' A blank rate stores 0, the value SetValue shows back as blank.
        objClient.DefaultBillingRate = IIf(txtDefaultBillingRate.Text = "", 0, txtDefaultBillingRate.Text)
        objClient.Website = txtWebsite.Text.ToString()
        objClient.Description = txtDescription.Text.ToString()
    End Sub

    '*************************************************
    ' display data object's dropdown value
    '*************************************************
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        ' Returns the selected item's value as a Guid. With an empty list the function falls
        ' through and returns Guid.Empty, its default.
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If

    End Function
    '*************************************************
    ' save data object
    '*************************************************
    Private Sub SaveValues()
        ' Only TTS.TSException is sent to the error page; any other exception propagates out of
        ' the handler.
        Try
            objClients.Save(objClient, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    '*************************************************
    ' export word file
    '*************************************************
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        ' Sends the client list as an HTML table served with a Word content type and an attachment
        ' file name, so the browser downloads it as a .doc.
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        ' first let's clean up the response.object 
        objResponse.Clear()
        objResponse.Charset = ""

        ' set the response mime type for word 
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        ' create a string writer 
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                ' instantiate a datagrid 
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objClients.GetClientDataTable(True, , , , , , , , , , _
                        , , , , , , , , , , _
                        , , , , session("ses_objEmployee").AccountId.ToString(), , , , strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                ' render the datagrid to the htmlwriter 
                objResponse.Write(sw.ToString())
                ' Ending the response stops normal page rendering from being added after the file
                ' content.
                objResponse.End()
            End Using
        End Using
    End Sub
    '*************************************************
    ' export excel file
    '*************************************************
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        ' Same as the Word export, but with an Excel content type and an .xls file name.
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        ' first let's clean up the response.object 
        objResponse.Clear()
        objResponse.Charset = ""

        ' set the response mime type for excel 
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        ' create a string writer 
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                ' instantiate a datagrid 
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objClients.GetClientDataTable(True, , , , , , , , , , _
                        , , , , , , , , , , _
                        , , , , session("ses_objEmployee").AccountId.ToString(), , , , strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                ' render the datagrid to the htmlwriter 
                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    '*************************************************
    ' export pdf file
    '*************************************************
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        ' Renders the same HTML table, then converts it with iTextSharp's HTMLWorker into an A4
        ' PDF written directly to the response stream. Margins are 10 points on the left, right
        ' and top and 0 at the bottom.
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        ' first let's clean up the response.object 
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        ' create a string writer 
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                ' instantiate a datagrid 
                Dim dg As New DataGrid
                Try
                    dg.DataSource = objClients.GetClientDataTable(True, , , , , , , , , , _
                        , , , , , , , , , , _
                        , , , , session("ses_objEmployee").AccountId.ToString(), , , , strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As StringReader = New StringReader(sw.ToString())
                Dim pdfDoc As Document = New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As HTMLWorker = New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open so that the parsed content is written
                ' out.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' Close finishes the PDF in the output stream; it must come before End.
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub
    '*************************************************
    ' export csv file
    '*************************************************
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        ' Builds CSV text by hand. The header holds the raw column names, each line ends with a
        ' trailing comma and CRLF, and values go through CsvField while header names do not.
        Response.Clear()
        ' With buffering on, the whole file is sent by the Flush below, then End stops the page
        ' from rendering.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt As New DataTable
        Dim sb As New StringBuilder

        Try
            dt = objClients.GetClientDataTable(True, , , , , , , , , , _
                , , , , , , , , , , _
                , , , , session("ses_objEmployee").AccountId.ToString(), , , , strFieldWithoutId, strJoin)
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
                sb.Append(CsvField(dt.Rows(i)(k).ToString()) + ","c)
            Next
            'append new line 
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    'quote a csv value that holds a separator, quote or line break
    Private Function CsvField(ByVal strValue As String) As String
        ' Quotes a value only when it holds a comma, quote, CR or LF, and doubles any quote
        ' inside. Example: He said "hi", ok becomes "He said ""hi"", ok".
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

    '*************************************************
    ' use to transform in to wizard format
    '*************************************************
    Protected Sub btnWizardSave_Click(sender As Object, e As EventArgs)
        ' The wizard setup's ClearValue left IDExpr as Nothing and the grid is hidden, so
        ' GetValuse inserts a new client. The user then moves on to the project page in wizard
        ' mode.
        GetValuse()

        SaveValues()
        Response.Redirect("Project.aspx?wizard=true")
    End Sub

End Class
