' Serves a page for listing, searching, sorting, adding, editing and changing the status of
' currency exchange rates for the signed-in employee's account, and for exporting them to Word,
' Excel, PDF or CSV. Every grid load and export asks
' objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable for the account's rows using the
' shared column and join lists, then binds or renders the result. Selecting a row loads its record
' into the form through SetValue and stores its key in ViewState("IDExpr"). That key puts
' GetValuse, imgupdate_Click and imgDelete_Click into edit mode, and ClearValue removes it to
' return to add mode. Save, update and delete each call SaveValues, then ClearValue, then
' DataGrid, so the grid shows the write.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Math
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Public Class CurrencyExchangeRate
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced on every load with the account's stored preferences; only its page size is read, on
    ''' the first load.
    ''' </summary>
    Dim GeneralPreferences As TTS.GeneralPreferences = New TTS.GeneralPreferences
    Dim GeneralPreferencess As TTS.GeneralPreferencess = New TTS.GeneralPreferencess
    ''' <summary>
    ''' Holds the record being edited or created for this request only, because each request builds
    ''' a new page instance with a fresh object. SetValue, imgupdate_Click and SetStatusGUID calls
    ''' replace it before GetValuse fills it.
    ''' </summary>
    Dim objCurrencyExchangeRate As TTS.CurrencyExchangeRate = New TTS.CurrencyExchangeRate
    Dim objCurrencyExchangeRates As TTS.CurrencyExchangeRates = New TTS.CurrencyExchangeRates
    ''' <summary>
    ''' Passed as the third argument to TTS.Utilities.GetStatus when the status list is filled.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Last table fetched by DataGrid or BindGrid; each call overwrites it.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Grid column list with the GUID key first; the aliases give the names CurrencyName,
    ''' BaseCurrencyName and StatusName that the search filter uses.
    ''' </summary>
    Dim strField() As String = {"tblCurrencyExchangeRate.CurrencyExchangeRateId", "tblCurrencyExchangeRate.ID", "tblCurrency.Name as CurrencyName", "tblCurrencyExchangeRate.ExchangeRate", "tblBaseCurrency.Name as BaseCurrencyName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Export column list; it matches strField except that the GUID key is replaced by a repeat of
    ''' ID, so exports carry no GUID key.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblCurrencyExchangeRate.ID", "tblCurrencyExchangeRate.ID", "tblCurrency.Name as CurrencyName", "tblCurrencyExchangeRate.ExchangeRate", "tblBaseCurrency.Name as BaseCurrencyName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' tblCurrency is joined twice, the second time aliased as tblBaseCurrency, so one query names
    ''' both the rate's currency and its base currency. LEFT OUTER joins keep rates whose currency
    ''' or status row is missing.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblCurrency on tblCurrencyExchangeRate.CurrencyId = tblCurrency.CurrencyId", " LEFT OUTER JOIN tblCurrency as tblBaseCurrency  on tblCurrencyExchangeRate.BaseCurrencyId = tblBaseCurrency.CurrencyId", " LEFT OUTER JOIN tblStatus on tblCurrencyExchangeRate.StatusId = tblStatus.StatusId"}
        Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' Without ses_object_type in session the user is sent to Login.aspx, and Response.End
            ' stops the rest of the page from running.
            If Session("ses_object_type") Is Nothing Then
                Response.Redirect("Login.aspx")
                Response.End()
            End If
            ' Runs on every request, postbacks included, so privileges and captions are set before
            ' any handler runs.
            LoadTag()
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Grid, navigation, menu and list bindings happen only on the first load; on postbacks the
        ' controls keep their contents through view state.
        If IsPostBack = False Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim uServercontrolc As Web.UI.UserControl = Page.FindControl("tagNavigation")
            Dim tagCNavigation As NavigationTag = uServercontrolc
            With tagCNavigation
                .AddLink("Currency Exchange Rate", "CurrencyExchangeRate.aspx")
            End With
            Dim uServercontrol As Web.UI.UserControl = Page.FindControl("tagMenu")
            Dim tagMenu As MenuTag = uServercontrol
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Currency and Tax"
            tagMenu.strMenuSub = "Currency Exchange Rate"
                DataGrid()
                FillStatusRadioList()
                CurrencyDropDown()
                ' BaseCurrencyDropDown also preselects the account's own currency.
                BaseCurrencyDropDown()
            End If
        LabID.Visible = False
        End Sub
    ''' <summary>
    ''' Finds the layout user controls by ID and casts them to their types. A control missing from
    ''' the page leaves Nothing, which fails on the first member access.
    ''' </summary>
    Private Sub LoadTag()
        Dim uServercontrol As Web.UI.UserControl = Page.FindControl("tagStartTags")
        Dim tagStartTags As StartTags = uServercontrol
        tagStartTags.SetFilePrivileges()
        uServercontrol = Page.FindControl("tagHeader")
        Dim tagHeader As HeaderTag = uServercontrol
        tagHeader.strHeader = "Currency Exchange Rates"
        Dim uServercontrola As Web.UI.UserControl = Page.FindControl("tagFormA")
        Dim tagFormA As FormTagA = uServercontrola
        tagFormA.strHeader = "Currency Exchange Rate"
        Dim uServercontrolc As Web.UI.UserControl = Page.FindControl("tagFormC")
        Dim tagFormC As FormTagC = uServercontrolc
        tagFormC.strHeader = "Currency Exchange Rates"
    End Sub
    Private Sub FillStatusRadioList()
        Dim objStatus As TTS.Status = New TTS.Status
        Dim aryStatus As ArrayList = New ArrayList
        Try
            aryStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = aryStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' The first status is preselected, so the first bound option starts selected.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Selects the radio item whose value equals the given status id; when nothing matches, the
    ''' current selection stays.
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
    Private Sub CurrencyDropDown()
        Dim objCurrency As TTS.Currency = New TTS.Currency
        Dim objCurrencys As TTS.Currencys = New TTS.Currencys
        Dim aryCurrency As ArrayList = New ArrayList
        Try
            aryCurrency = objCurrencys.GetCurrencys("", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddCurrency.DataSource = aryCurrency
        ddCurrency.DataValueField = "CurrencyId"
        ddCurrency.DataTextField = "Name"
        ddCurrency.DataBind()
    End Sub
    Private Sub SetCurrencyDropdown()
        ' Runs only for a record with a non-empty key, because comparing a Guid to Nothing
        ' compares it with Guid.Empty. Items are matched by the GUID's string form against each
        ' item's Value.
        If objCurrencyExchangeRate.CurrencyExchangeRateId <> Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddCurrency.Items.Count - 1
                If objCurrencyExchangeRate.CurrencyId.ToString = ddCurrency.Items(i).Value Then
                    ddCurrency.SelectedIndex = i
                    ddCurrency.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub BaseCurrencyDropDown()
        Dim objCurrency As TTS.Currency = New TTS.Currency
        Dim objCurrencys As TTS.Currencys = New TTS.Currencys
        Dim aryCurrency As ArrayList = New ArrayList
        Try
            aryCurrency = objCurrencys.GetCurrencys("", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddBaseCurrency.DataSource = aryCurrency
        ddBaseCurrency.DataValueField = "CurrencyId"
        ddBaseCurrency.DataTextField = "Name"
        ddBaseCurrency.DataBind()
        ' Defaults the base currency to the account's currency; ClearValue and
        ' Grd_SelectedIndexChanging set the same default.
        ddBaseCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString
    End Sub
    Private Sub SetBaseCurrencyDropdown()
        ' Matches items the same way SetCurrencyDropdown does. When no item matches, the
        ' account-currency default set earlier remains.
        If objCurrencyExchangeRate.CurrencyExchangeRateId <> Nothing Then
            Dim i As Integer = 0
            For i = 0 To ddBaseCurrency.Items.Count - 1
                If objCurrencyExchangeRate.BaseCurrencyId.ToString = ddBaseCurrency.Items(i).Value Then
                    ddBaseCurrency.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub DataGrid()
        Try
            ' Fetches all of the account's rates with the grid columns and joins. Every other
            ' argument is a blank string, a zero or 1/1/1900.
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' An empty table still binds, and the label shows the no-record text.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No CurrencyExchangeRate found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        ' Paging refetches through BindGrid(), so the current sort carries over to the new page.
        ' Any search filter is dropped and the search box is cleared.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The account's currency is set first as a default; SetValue then shows the record's
        ' base currency when it is in the list.
        ddBaseCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString
        ' Loads the chosen row's record by its grid data key and fills the form in edit mode.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ' Later postbacks read this stored key to know which record is being edited; ClearValue
        ' resets it to Nothing.
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString

        txtSearch.Text = ""
    End Sub
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting

        ' Clicking the same column toggles the direction, and a new column starts ascending. For
        ' example, the first click on CurrencyName gives " ASC", a second click " DESC" and a
        ' third " ASC". The leading space lets the direction be appended straight to the column
        ' name.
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
    Private Function BindGrid() As Data.DataView
        Dim dvData As DataView = New DataView
        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The sort becomes the column plus the direction, for example "CurrencyName ASC". With no
        ' stored column, the table's default view keeps the query order.
        If ViewState("sortExpr") IsNot Nothing Then
            dvData = New DataView
            dvData.Table = dt
            dvData.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
                dvData = dt.DefaultView
        End If
        Return dvData
    End Function
    ''' <summary>
    ''' Builds a filtered, unsorted view of the account's rates for a search term.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As Data.DataView
        Dim dvData As New DataView


        Try
            dt = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dvData = New DataView
        dvData.Table = dt
        ' The search view is unsorted, so a search result drops any column sort chosen earlier.
        dvData.Sort = String.Empty

        Dim number As String = strSearch
        ' Digits are pulled out of the term for the numeric comparisons: "USD 12" gives "12" and
        ' numericVal 12. A term with no digits, or with more digits than Int32 holds, leaves
        ' numericVal at 0 because TryParse fails.
        Dim rgx As New System.Text.RegularExpressions.Regex("[^0-9]")
        number = rgx.Replace(number, "")
        Dim numericVal As Integer
        Int32.TryParse(number, numericVal)
        ' Escapes the term for a DataView LIKE. [, ], * and % are wrapped in brackets so they
        ' match literally, and single quotes are doubled, so "a%b" becomes "a[%]b" and "O'Neil"
        ' becomes "O''Neil".
        Dim strFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\[\]*%]", "[$0]").Replace("'", "''")
        ' A row matches when either currency name or the status name contains the term, or when ID
        ' or ExchangeRate equals the extracted number. For "USD 12" that is any name containing
        ' "USD 12", or an ID or rate of 12.
        dvData.RowFilter = "CurrencyName LIKE '%" + strFilter + "%' Or BaseCurrencyName LIKE '%" + strFilter + "%'" & " Or StatusName LIKE '%" + strFilter + "%' Or ID in (" & numericVal & ") Or ExchangeRate in (" & numericVal & ")"
        Return dvData
    End Function

    ''' <summary>
    ''' Returns the form to add mode: blank inputs, the account's currency as base, the second
    ''' status option, no grid selection and no stored key. Save buttons are shown and update and
    ''' delete are hidden.
    ''' </summary>
    Private Sub ClearValue()

        txtID.Text = ""
        ddCurrency.SelectedIndex = -1
        txtExchangeRate.Text = ""
        txtStartDate.Text = ""
        txtEndDate.Text = ""
        ddBaseCurrency.SelectedValue = Session("ses_objEmployee").Account.CurrencyId.ToString
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub
    ''' <summary>
    ''' Fetches the record by key and copies it into the form. A zero ID or rate and the date
    ''' 1/1/1900 show as blank, which mirrors how GetValuse stores blank inputs.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)

        Try
            objCurrencyExchangeRate = objCurrencyExchangeRates.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtID.Text = IIf(objCurrencyExchangeRate.ID = 0, "", objCurrencyExchangeRate.ID)
        SetCurrencyDropdown()
        txtExchangeRate.Text = IIf(objCurrencyExchangeRate.ExchangeRate = 0, "", objCurrencyExchangeRate.ExchangeRate)
        txtStartDate.Text = IIf(objCurrencyExchangeRate.StartDate = #1/1/1900#, "", objCurrencyExchangeRate.StartDate.ToShortDateString)
        txtEndDate.Text = IIf(objCurrencyExchangeRate.EndDate = #1/1/1900#, "", objCurrencyExchangeRate.EndDate.ToShortDateString)
        SetBaseCurrencyDropdown()
        SetValuesStatus(objCurrencyExchangeRate.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' JavaScriptStringEncode keeps quotes in the base currency name from ending the confirm
        ' string early.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete CurrencyExchangeRate named " & HttpUtility.JavaScriptStringEncode(objCurrencyExchangeRate.BaseCurrency.Name) & " ?')"
    End Sub
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty search box shows the full list in the current sort order instead of filtering
        ' it.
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
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        ' Acts only when a row was selected. The record is fetched again because page fields do
        ' not survive the postback, and GetValuse then overwrites it with the form values.
        If (ViewState("IDExpr")) IsNot Nothing Then
            Try
                objCurrencyExchangeRate = objCurrencyExchangeRates.GetById(ViewState("IDExpr").ToString)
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
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ClearValue()
        ' Suggests the next ID as IDCheck's result plus one, so a result of 7 shows 8. The user
        ' can still edit it before saving.
        Dim nNewIdSuggested As Integer = objCurrencyExchangeRates.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = nNewIdSuggested.ToString
        upAddIn.Visible = True
    End Sub
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgDelete.Click
        If (ViewState("IDExpr")) IsNot Nothing Then
            Try
                ' Replaces the record with the object SetStatusGUID returns after it applies a
                ' fixed status identifier, then saves that object through SaveValues as an update
                ' does.
                objCurrencyExchangeRate = objCurrencyExchangeRates.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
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
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        ' Works like imgSave_Click but keeps the form open and pre-fills the next suggested ID, so
        ' several rates can be entered in a row.
        GetValuse()
        SaveValues()
        ClearValue()
        Dim nNewIdSuggested As Integer = objCurrencyExchangeRates.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = nNewIdSuggested.ToString
        DataGrid()
    End Sub
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        ' With a stored key the record is an edit, so it keeps its key and gets modification
        ' stamps. Without one it is new and gets creation and status-change stamps.
        If (ViewState("IDExpr")) IsNot Nothing Then
            objCurrencyExchangeRate.CurrencyExchangeRateId = New Guid(ViewState("IDExpr").ToString)
            ' The status changes through SetStatusGUID only when the selection differs. That call
            ' replaces objCurrencyExchangeRate with the returned object, and the lines below stamp
            ' and fill that object.
            If objCurrencyExchangeRate.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objCurrencyExchangeRate = objCurrencyExchangeRates.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Timestamps are Now converted into the employee's time zone, looked up by its system
            ' id.
            objCurrencyExchangeRate.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objCurrencyExchangeRate.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())

        Else
            objCurrencyExchangeRate.StatusId = New Guid(radStatus.SelectedItem.Value)
            objCurrencyExchangeRate.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objCurrencyExchangeRate.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
            objCurrencyExchangeRate.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objCurrencyExchangeRate.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        ' Blank inputs are stored as 0 or 1/1/1900. Other text goes through VB's implicit
        ' conversion, so text that cannot convert throws.
        objCurrencyExchangeRate.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objCurrencyExchangeRate.CurrencyId = DropDownValue(ddCurrency)
        objCurrencyExchangeRate.ExchangeRate = IIf(txtExchangeRate.Text = "", 0, txtExchangeRate.Text)
        objCurrencyExchangeRate.StartDate = IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text)
        objCurrencyExchangeRate.EndDate = IIf(txtEndDate.Text = "", #1/1/1900#, txtEndDate.Text)
        objCurrencyExchangeRate.BaseCurrencyId = DropDownValue(ddBaseCurrency)

    End Sub
    Private Sub SaveValues()

        Try
            ' Only TTS.TSException is sent to the error page; any other exception from Save
            ' propagates out of the handler.
            objCurrencyExchangeRates.Save(objCurrencyExchangeRate, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the selected item's GUID, or Guid.Empty when the list has no items, because the
    ''' return value is then never assigned.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then ' drop down filled
            DropDownValue = New Guid(dd.SelectedItem.Value) ' select value
        End If
    End Function
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnWord.Click
        Dim response As HttpResponse = HttpContext.Current.Response

        '    ' first let's clean up the response.object 
        response.Clear()
        response.Charset = ""

        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=" & "GridViewExport.doc")

        '    ' create a string writer
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                '        ' instantiate a datagrid
                Dim dg As New DataGrid()
                Try
                    ' Exports use strFieldWithoutId, so the GUID key column is left out.
                    dg.DataSource = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                ' The Word file is the DataGrid's HTML table served under a Word content type with
                ' a .doc name. Response.End stops the page so its own markup is not appended.
                dg.RenderControl(hw)
                response.Write(sw.ToString())
                response.End()
            End Using
        End Using
    End Sub
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnExcel.Click

        Dim response As HttpResponse = HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        ' As with the Word export, the spreadsheet is HTML table markup served under an Excel
        ' content type.
        response.ContentType = "application/vnd.ms-excel"

        response.AddHeader("Content-Disposition", "attachment;filename=" & "GridViewExport.xls")

        '    ' create a string writer
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                '        ' instantiate a datagrid
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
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
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnPDF.Click
        Dim response As HttpResponse = HttpContext.Current.Response

        '    ' first let's clean up the response.object 
        response.Clear()
        response.Charset = ""

        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=" & "GridViewExport.pdf")

        '    ' create a string writer
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                '        ' instantiate a datagrid
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                ' A4 page with 10-point left, right and top margins and no bottom margin.
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer is attached before Open so that parsed content streams to the
                ' response. Close finishes the PDF before Response.End stops the page.
                PdfWriter.GetInstance(pdfDoc, response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                response.End()

            End Using
        End Using
    End Sub
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        ' Buffering holds the whole CSV until Flush sends it.
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtEvents As New DataTable
        Dim sbdstr As New StringBuilder
        Try
            dtEvents = objCurrencyExchangeRates.GetCurrencyExchangeRateDataTable(True, "", 0, "", 0D, #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The header row is every column name followed by a comma, so each line ends with a
        ' trailing comma.
        For i = 0 To dtEvents.Columns.Count - 1
            sbdstr.Append(dtEvents.Columns(i).ColumnName + ",")
        Next
        ' Each line ends with CR LF.
        sbdstr.Append(vbCr & vbLf)
        For j = 0 To dtEvents.Rows.Count - 1
            For k = 0 To dtEvents.Columns.Count - 1
                ' Each value is quoted and its inner quotes doubled, so the text Say "hi" becomes
                ' "Say ""hi""",.
                sbdstr.Append("""" & dtEvents.Rows(j).Item(k).ToString().Replace("""", """""") & """,")
            Next k
            sbdstr.Append(vbCr & vbLf)
        Next j
        Response.Output.Write(sbdstr.ToString())
        Response.Flush()
        Response.End()
    End Sub
End Class
