Imports TTS
Imports System.IO
Imports System.Data
Imports System
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser

Partial Public Class EmployeeBillingRateHistory
    Inherits System.Web.UI.Page

#Region "Class objects"

    ''' <summary>
    ''' GeneralPreferences is replaced in Page_Load by the preferences stored for the signed-in
    ''' account. Only its PageSize is read here, to set the grid page size on the first request.
    ''' </summary>
    Private GeneralPreferences As New TTS.GeneralPreferences
    Private GeneralPreferencess As New TTS.GeneralPreferencess

    ''' <summary>
    ''' Holds the single rate record being edited or created. SetValue, imgupdate_Click and
    ''' imgDelete_Click load it, GetValuse copies the form into it, and SaveValues persists it. The
    ''' page object is rebuilt on every request, so a new record always starts from a fresh
    ''' instance.
    ''' </summary>
    Private objEmployeeBillingRateHistory As New TTS.EmployeeBillingRateHistory
    Private objEmployeeBillingRateHistorys As New TTS.EmployeeBillingRateHistorys

    Private objEmployee As New TTS.Employee
    Private objEmployees As New TTS.Employees

#End Region

#Region "Private variables"

    ''' <summary>
    ''' Passed unchanged to TTS.Utilities.GetStatus when the status radio list is filled; nothing on
    ''' this page assigns it.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True

    ''' <summary>
    ''' Page-level table refilled by DataGrid and by both BindGrid overloads. The CSV export uses
    ''' its own local table instead.
    ''' </summary>
    Private dt As New DataTable

    ''' <summary>
    ''' Read from the query string on every request. It scopes every query, the navigation link and
    ''' every saved record to one employee.
    ''' </summary>
    Dim strEmployeeId As String = ""

#End Region

#Region "Field names to select"
    ''' <summary>
    ''' The key column is included so the grid's DataKeys can carry the record id. Both dates are
    ''' formatted in SQL with style 107 and cut to 12 characters, so StartDate and EnadDate reach
    ''' the page as text, which lets the search filter match them with LIKE.
    ''' </summary>
    Dim strField() As String = {"tblEmployeeBillingRateHistory.EmployeeBillingRateHistoryId", "tblEmployeeBillingRateHistory.BillingRate", "tblEmployeeBillingRateHistory.EmployeeRate", "  LEFT(CONVERT(VARCHAR,tblEmployeeBillingRateHistory.StartDate, 107), 12) as StartDate", "  LEFT(CONVERT(VARCHAR,tblEmployeeBillingRateHistory.EnadDate, 107), 12) as EnadDate", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Used by the Word, Excel, PDF and CSV exports, so the downloaded files carry no id column.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblEmployeeBillingRateHistory.BillingRate", "tblEmployeeBillingRateHistory.EmployeeRate", "  LEFT(CONVERT(VARCHAR,tblEmployeeBillingRateHistory.StartDate, 107), 12) as StartDate", "  LEFT(CONVERT(VARCHAR,tblEmployeeBillingRateHistory.EnadDate, 107), 12) as EnadDate", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' LEFT OUTER JOIN keeps rate rows that have no matching status; StatusName is null for those
    ''' rows.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblEmployeeBillingRateHistory.StatusId = tblStatus.StatusId"}

#End Region

#Region "Page load"

    ''' <summary>
    ''' Every request, postbacks included, first checks the login, the EmployeeId and that the
    ''' employee belongs to the session's account. Each handler further down relies on objEmployee
    ''' and strEmployeeId having passed these checks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session object means nobody is signed in. Response.End stops the rest of the
        ' page from running after the redirect.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strEmployeeId = Request.QueryString("EmployeeId")
        ' A missing EmployeeId ends the response with a message instead of querying with an empty
        ' id.
        If strEmployeeId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        objEmployee = objEmployees.GetById(strEmployeeId)
        ' The employee must belong to the same account as the signed-in user; otherwise the
        ' response ends before any rate data is read.
        If objEmployee.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Must run after objEmployee is loaded, because the header texts are built from the
        ' employee's first name.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Page size, navigation, menu, grid and status list are set only on the first request; on
        ' postbacks the controls keep these through ViewState.
        If Not IsPostBack Then

            Grd.PageSize = GeneralPreferences.PageSize().Size

            ' Set path in tagNavigation
            Dim uc2 As UserControl = DirectCast(Page.FindControl("tagNavigation"), UserControl)
            With DirectCast(uc2, NavigationTag)
                .AddLink("Employees", "Employees.aspx")
                ' The link back to this page carries the same EmployeeId, so following it passes
                ' the query-string check above.
                .AddLink("Employee Rate", "EmployeeBillingRateHistory.aspx?EmployeeId=" + strEmployeeId)
            End With

            'Get Menu Id TagMenu
            Dim uc As UserControl = DirectCast(Page.FindControl("tagMenu"), UserControl)
            With DirectCast(uc, MenuTag)
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Employee"
            End With

            DataGrid()
            FillStatusRadioList()

        End If

    End Sub

#End Region

#Region "Load Data for Tag"

    Private Sub LoadTag()

        ' Tag : - StartTags 
        Dim uc88 As UserControl = DirectCast(Page.FindControl("tagStartTags"), UserControl)
        With DirectCast(uc88, StartTags)
            .SetFilePrivileges()
        End With

        ' Tag : - HeaderTag
        Dim uc1 As UserControl = DirectCast(Page.FindControl("tagHeader"), UserControl)
        With DirectCast(uc1, HeaderTag)
            .strHeader = objEmployee.FirstName & " - Rates"
        End With

        ' Tag : - FormTagA
        Dim uc As UserControl = DirectCast(Page.FindControl("tagFormA"), UserControl)
        With DirectCast(uc, FormTagA)
            .strHeader = objEmployee.FirstName & " - Rate"
        End With

        ' Tag : - FormTagC
        Dim uc5 As UserControl = DirectCast(Page.FindControl("tagFormC"), UserControl)
        With DirectCast(uc5, FormTagC)
            .strHeader = objEmployee.FirstName & " - Rate History"
        End With


    End Sub

#End Region

#Region "Create and Save"

    ''' <summary>
    ''' Binds the statuses returned by GetStatus, using StatusId as the item value and Name as the
    ''' text. A failure stores the exception in the session for ErrorPage.aspx and redirects there.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim al As New ArrayList

        Try
            al = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = al
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the first radio item whose value equals the given text; if none matches, the current
    ''' selection is left as it is. The match is a plain string comparison, so the id must have the
    ''' same text form as the list values.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items.Item(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

#End Region


#Region "DatGrid"

    ''' <summary>
    ''' Reloads every rate for the account and employee and binds it unsorted. The empty strings,
    ''' zeros and 1/1/1900 dates are the same blank values this page uses elsewhere; only the
    ''' account, field list, join and employee id are filled in. An empty result shows the no-record
    ''' label instead.
    ''' </summary>
    Private Sub DataGrid()

        Try
            dt = objEmployeeBillingRateHistorys.GetEmployeeBillingRateHistoryDataTable(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strEmployeeId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Employee Rate found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Re-queries through BindGrid without search text, so the current sort is kept but any search
    ''' filter is lost; the search box is cleared to match what the grid shows.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Loads the chosen row into the form and stores its id in ViewState("IDExpr"). GetValuse,
    ''' imgupdate_Click and imgDelete_Click use that id to tell an edit from a new record.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Sorting toggles the direction on a repeated column. Example: clicking StartDate the first
    ''' time gives " ASC", clicking it again gives " DESC", and then clicking BillingRate resets to
    ''' " ASC". The leading space lets BindGrid append the direction directly to the column name.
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
    ''' Returns the full list, sorted by the ViewState column and direction when a sort was chosen
    ''' (for example "StartDate ASC"), or in query order otherwise.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView

        Try
            dt = objEmployeeBillingRateHistorys.GetEmployeeBillingRateHistoryDataTable(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strEmployeeId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If

        Return dv
    End Function
    ''' <summary>
    ''' Returns the full list filtered by the search text, with sorting cleared, so a search result
    ''' always comes back in query order.
    ''' </summary>
    Private Function BindGrid(strSearch As String) As DataView
        Dim dv As New DataView

        Try
            dt = objEmployeeBillingRateHistorys.GetEmployeeBillingRateHistoryDataTable(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin, strEmployeeId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        'to filter Int type
        Dim searchResult As Integer
        ' Strips non-digits for the numeric match; for example "$45.50" becomes "4550". When no
        ' digits remain, TryParse leaves searchResult at 0, so rows with a rate of 0 match any
        ' text-only search.
        Dim sanitisedString As String = strSearch
        Dim digitsOnly As Regex = New Regex("[^0-9]")
        sanitisedString = digitsOnly.Replace(sanitisedString, "")
        Integer.TryParse(sanitisedString, searchResult)

        ' quotes in the search text are doubled for the filter expression
        Dim strFilterText As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")

        ' Brackets, asterisks and percent signs in the search text were wrapped in brackets so
        ' that LIKE treats them literally; for example "50%" becomes "50[%]". The text columns
        ' match anywhere inside the value, while both rates match only exact equality with the
        ' parsed number.
        dv.RowFilter = " EnadDate  LIKE '%" & strFilterText & "%'" _
            & " Or StartDate  LIKE '%" & strFilterText & "%' " _
            & " Or StatusName  LIKE '%" & strFilterText & "%'" _
            & " Or BillingRate  IN (" & searchResult & ")" _
            & " Or EmployeeRate  IN (" & searchResult & ")"

        Return dv
    End Function

    ''' <summary>
    ''' Puts the form back into new-record mode. It clears the inputs, deselects the grid row and
    ''' drops IDExpr so the next save creates a record, then shows the save buttons and hides update
    ''' and delete. The status radio is set to its second item.
    ''' </summary>
    Private Sub ClearValue()
        txtBillingRate.Text = ""
        txtEmployeeRate.Text = ""
        txtStartDate.Text = ""
        txtEnadDate.Text = ""
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub
    ''' <summary>
    ''' Fills the form from the stored record and switches the buttons to edit mode. The delete
    ''' button's browser confirmation shows the record's billing rate.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objEmployeeBillingRateHistory = objEmployeeBillingRateHistorys.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' For a numeric property, comparing with Nothing means comparing with zero, so a stored
        ' rate of 0 is shown as an empty box.
        txtBillingRate.Text = IIf(objEmployeeBillingRateHistory.BillingRate = Nothing, "", objEmployeeBillingRateHistory.BillingRate)
        txtEmployeeRate.Text = IIf(objEmployeeBillingRateHistory.EmployeeRate = Nothing, "", objEmployeeBillingRateHistory.EmployeeRate)
        ' 1/1/1900 is what GetValuse stores for a blank date, so it is shown as empty here.
        txtStartDate.Text = IIf(objEmployeeBillingRateHistory.StartDate = #1/1/1900#, "", objEmployeeBillingRateHistory.StartDate.ToShortDateString)
        txtEnadDate.Text = IIf(objEmployeeBillingRateHistory.EnadDate = #1/1/1900#, "", objEmployeeBillingRateHistory.EnadDate.ToShortDateString)
        SetValuesStatus(objEmployeeBillingRateHistory.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete EmployeeBillingRateHistory named " & objEmployeeBillingRateHistory.BillingRate & " ?')"

    End Sub

    ''' <summary>
    ''' Empty search text gives the full list in the remembered sort order; any other text gives the
    ''' filtered, unsorted list. ClearValue afterwards leaves edit mode.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim str1 As String = txtSearch.Text.ToString

        If str1.Length > 0 Then
            Grd.DataSource = BindGrid(str1)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()

        ClearValue()
    End Sub
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Employees.aspx")
    End Sub

    ''' <summary>
    ''' Reloads the stored record first, so any fields not on the form keep their stored values.
    ''' GetValuse then overwrites the form fields before the save.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click

        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objEmployeeBillingRateHistory = objEmployeeBillingRateHistorys.GetById(ViewState("IDExpr").ToString)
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
    ''' Marks the record with a fixed status through SetStatusGUID rather than removing the row. The
    ''' object it returns is then saved like any other edit.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click

        If ViewState("IDExpr") IsNot Nothing Then
            'Use GUI Id instead of EmployeeBillingRateHistory ID for set inactive status
            Try
                objEmployeeBillingRateHistory = objEmployeeBillingRateHistorys.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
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
    ''' imgSave is visible only after ClearValue, when IDExpr is Nothing, so GetValuse takes the
    ''' create branch. The panel closes after the save.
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
    ''' Same save as imgSave_Click, but the panel stays open with a cleared form so another rate can
    ''' be entered straight away.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub
    ''' <summary>
    ''' With IDExpr set, it keeps the record id and stamps the modifier; otherwise it stamps the
    ''' status, status date and creator for a new record. Both paths then copy the account, rates,
    ''' dates and query-string employee id.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)


        If ViewState("IDExpr") IsNot Nothing Then

            objEmployeeBillingRateHistory.EmployeeBillingRateHistoryId = New Guid(ViewState("IDExpr").ToString)
            Dim strStatusIdMyOld As Guid = objEmployeeBillingRateHistory.StatusId

            ' On a status change, SetStatusGUID replaces the whole object with the one it returns.
            ' This happens before the form values are copied, so the edits still land on the
            ' replaced object.
            If strStatusIdMyOld <> New Guid(radStatus.SelectedItem.Value) Then
                objEmployeeBillingRateHistory = objEmployeeBillingRateHistorys.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            objEmployeeBillingRateHistory.ModificationDate = Now
            objEmployeeBillingRateHistory.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)


        Else
            objEmployeeBillingRateHistory.StatusId = New Guid(radStatus.SelectedItem.Value)
            objEmployeeBillingRateHistory.StatusChangeDate = Now
            objEmployeeBillingRateHistory.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objEmployeeBillingRateHistory.CreationDate = Now
        End If

        objEmployeeBillingRateHistory.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' The box text is converted to the property type on assignment, so it must parse as a
        ' number in the server's culture; an empty box stores 0.
        objEmployeeBillingRateHistory.BillingRate = IIf(txtBillingRate.Text = "", 0, txtBillingRate.Text)
        objEmployeeBillingRateHistory.EmployeeRate = IIf(txtEmployeeRate.Text = "", 0, txtEmployeeRate.Text)
        ' An empty date box stores 1/1/1900, which SetValue turns back into an empty box.
        objEmployeeBillingRateHistory.StartDate = IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text)
        objEmployeeBillingRateHistory.EnadDate = IIf(txtEnadDate.Text = "", #1/1/1900#, txtEnadDate.Text)

        ' strEmployeeId get by Query String above
        objEmployeeBillingRateHistory.EmployeeId = New Guid(strEmployeeId)

    End Sub

    ''' <summary>
    ''' Only TSException is caught and sent to the error page; any other exception from Save
    ''' propagates.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objEmployeeBillingRateHistorys.Save(objEmployeeBillingRateHistory, False, True)
        Catch tex As TSException
            Session("ses_objException") = tex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' With no items, the function ends without a Return, so it yields the default Guid.Empty.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As System.Web.UI.WebControls.DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

#End Region

#Region "Excel, PDF, CSV "

    ''' <summary>
    ''' Binds an in-memory DataGrid to the export fields and renders it as HTML into the response as
    ''' a .doc attachment. Response.End stops the page so its normal markup is not appended to the
    ''' file.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim response As HttpResponse = HttpContext.Current.Response

        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter
            Using hw As New HtmlTextWriter(sw)
                Dim ds As New DataGrid

                Try
                    ds.DataSource = objEmployeeBillingRateHistorys.GetEmployeeBillingRateHistoryDataTable(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strEmployeeId)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try


                ds.DataBind()
                ds.RenderControl(hw)
                response.Write(sw.ToString())
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, sent as an .xls attachment.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim response As HttpResponse = HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter
            Using hw As New HtmlTextWriter(sw)
                Dim ds As New DataGrid
                Try
                    ds.DataSource = objEmployeeBillingRateHistorys.GetEmployeeBillingRateHistoryDataTable(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strEmployeeId)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try

                ds.DataBind()
                ds.RenderControl(hw)
                response.Write(sw.ToString())
                response.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Renders the grid to HTML, then has iTextSharp's HTMLWorker parse it into an A4 document with
    ''' 10-point margins except a zero bottom margin. PdfWriter must be attached before Open, and
    ''' Close writes the finished PDF to the output stream before Response.End.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim response As HttpResponse = HttpContext.Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim ds As New DataGrid

                Try
                    ds.DataSource = objEmployeeBillingRateHistorys.GetEmployeeBillingRateHistoryDataTable(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strEmployeeId)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try


                ds.DataBind()
                ds.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV by hand. The header row holds the bare column names, and each data value is
    ''' quoted with inner quotes doubled; for example 12"x becomes "12""x". Every line, header
    ''' included, ends with a trailing comma before CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = _
        "application/text "

        Dim dt As New DataTable
        Dim sb As New StringBuilder

        Try
            dt = objEmployeeBillingRateHistorys.GetEmployeeBillingRateHistoryDataTable(True, "", 0D, 0D, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin, strEmployeeId)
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
        For x As Integer = 0 To dt.Rows.Count - 1
            For y As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append("""" & dt.Rows(x)(y).ToString().Replace("""", """""") & """,")
            Next
            'append new line 
            sb.Append(vbCr & vbLf)
        Next
        ' The buffered text is flushed before Response.End, so the page's own markup never follows
        ' the CSV.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

#End Region

  
End Class
