' Runs the cost center setup page: it lists the signed-in account's cost centers in a pageable,
' sortable, searchable grid, edits one record at a time in a form panel, and exports the whole
' list as Word, Excel, PDF or CSV. Every request checks the session, and only the first load sets
' paging, navigation and menu and binds the grid and status list. Selecting a row stores its key
' in ViewState "IDExpr"; the update, delete and save handlers read that key to choose between
' editing and creating, copy the form into objCostCenter through GetValuse, persist it with
' SaveValues, then reset the form with ClearValue and rebind. Data errors are stored in the
' session and the user is redirected to the error page.
Imports System
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.IO
Imports System.Web.UI
Imports System.Text
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.Drawing.Color
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports TTS
Imports System.Security.Cryptography
Imports Encryption

Partial Public Class CostCenter
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Filled from the account's saved preferences on every request; on the first load it supplies
    ''' the grid page size.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' The record being created or edited. The page object is rebuilt on every request, so this
    ''' starts as a new, empty cost center unless a handler loads one by key.
    ''' </summary>
    Dim objCostCenter As New TTS.CostCenter
    Dim objCostCenters As New TTS.CostCenters
    ''' <summary>
    ''' Passed to Utilities.GetStatus when the status radio list is filled.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Shared by DataGrid and both BindGrid overloads; each call reloads it from storage before
    ''' use.
    ''' </summary>
    Dim dt As New DataTable

    ''' <summary>
    ''' Columns and joins for the grid queries; strField keeps CostCenterId so rows can be keyed,
    ''' while strFieldWithoutId drops it so exports show only user-facing columns, with the status
    ''' name brought in through strJoin.
    ''' </summary>
    Dim strField() As String = {"tblCostCenter.CostCenterId", "tblCostCenter.ID", "tblCostCenter.Code", "tblCostCenter.Name", "tblCostCenter.SortOrder", _
                                           "tblStatus.Name as StatusName"}
    Dim strFieldWithoutId() As String = {"tblCostCenter.ID", "tblCostCenter.Code", "tblCostCenter.Name", "tblCostCenter.SortOrder", _
                                           "tblStatus.Name as StatusName"}
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblCostCenter.StatusId = tblStatus.StatusId"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session object type the user is sent to login; Response.Redirect ends the
        ' request, so nothing below runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Header and form tags are set on every request, postbacks included, not only on the first
        ' load.
        Call LoadTag()

        'enable responsive tables in IE browsers by calling the js function once javascript had been evaluated.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        'get the general page settings
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        ' Page size, navigation, menu, grid and status list are set only on the first load; on
        ' postbacks they come back from view state.
        If Not IsPostBack Then

            'PageSize
            grd.PageSize = GeneralPreferences.PageSize.Size

            'Navigation
            Dim myUserControlNav As UserControl = CType(Me.Page.FindControl("tagNavigation"), UserControl)
            Dim Nav As NavigationTag = CType(myUserControlNav, NavigationTag)
            With Nav
                .AddLink("CostCenter", "CostCenter.aspx")
            End With

            'MenuTag 
            Dim myUserControlMenu As UserControl = CType(Me.Page.FindControl("tagMenu"), UserControl)
            Dim Menu As MenuTag = CType(myUserControlMenu, MenuTag)
            With Menu
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Timesheet Setup"
                .strMenuSub = "Cost Center"
            End With
            ' The grid is bound before the status list, and the list is bound with its first item
            ' selected.
            Call DataGrid()
            Call FillStatusRadioList()
        End If

        ' Hidden on every request.
        LabID.Visible = False
    End Sub
    Private Sub LoadTag()
        'StarTags 
        Dim myUserControl As UserControl = CType(Me.Page.FindControl("tagStartTags"), UserControl)
        Dim tgStartTags As StartTags = CType(myUserControl, StartTags)
        With tgStartTags
            ' File privileges are applied through the StartTags control before any grid or form
            ' work.
            .SetFilePrivileges()
        End With

        'Header 
        Dim myUserControlHeader As UserControl = CType(Me.Page.FindControl("tagHeader"), UserControl)
        Dim Header As HeaderTag = CType(myUserControlHeader, HeaderTag)
        With Header
            .strHeader = "Cost Centers"
        End With

        Dim myUserControlFormA As UserControl = CType(Me.Page.FindControl("tagFormA"), UserControl)
        Dim TagFormA As FormTagA = CType(myUserControlFormA, FormTagA)
        With TagFormA
            .strHeader = "Cost Center"
        End With

        Dim myUserControlFormC As UserControl = CType(Me.Page.FindControl("tagFormC"), UserControl)
        Dim TagFormC As FormTagC = CType(myUserControlFormC, FormTagC)
        With TagFormC
            .strHeader = "Cost Centers"
        End With
    End Sub
    Private Sub FillStatusRadioList()
        Dim objstatus As New TTS.Status
        Dim ArrStatus As New ArrayList
        Try
            ' Any failure here redirects, which ends the request, so binding never runs on a
            ' failed load.
            ArrStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = ArrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Selects the first status by default for a fresh form.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Finds the radio item whose value matches the stored status id; if none matches, the current
    ''' selection is left unchanged.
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
    'Bind Grid 
    Private Sub DataGrid()
        Try
            dt = objCostCenters.GetCostCenterDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        grd.DataSource = dt
        grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Cost Center found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    Private Sub grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grd.PageIndexChanging
        ' Rebinds through BindGrid() so the stored sort order carries across pages; any search
        ' filter is dropped, and the search box is cleared to match.
        grd.PageIndex = e.NewPageIndex
        grd.DataSource = BindGrid()
        grd.DataBind()
        Call ClearValue()
        'Clear Serach 
        txtSearch.Text = ""
    End Sub
    Private Sub grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles grd.SelectedIndexChanging
        ' Fills the form from the selected row's key and shows the edit panel. GetValuse later
        ' parses "IDExpr" as a Guid, so the grid's data key must be a GUID string.
        Call SetValue(grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ' This key is what update, delete and GetValuse read on later postbacks to know a record
        ' is being edited.
        Me.ViewState("IDExpr") = grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub
    Private Sub grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles grd.Sorting
        ' Clicking the column already sorted flips direction, and a new column starts ascending.
        ' Example: Name gives "Name ASC", Name again gives "Name DESC", then Code gives "Code
        ' ASC".
        If Me.ViewState("sortExpr") = e.SortExpression Then
            If Not Me.ViewState("sortExprType") Is Nothing Then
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
        grd.DataSource = BindGrid()
        grd.DataBind()
        Call ClearValue()

        'Clear Serach 
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Reloads the account's cost centers and, when a sort has been stored, returns a view ordered
    ''' by sortExpr plus sortExprType, such as "Name DESC"; otherwise it returns the table's default
    ''' view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim myView As New DataView 'For sorting 
        Try
            dt = objCostCenters.GetCostCenterDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        'to sort columns in a grid.
        'if we have sort experision we order by sortExpr  ASC or DESC
        If Not Me.ViewState("sortExpr") Is Nothing Then
            myView = New DataView
            myView.Table = dt
            myView.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            myView = dt.DefaultView
        End If
        Return myView

    End Function
    ''' <summary>
    ''' Builds a search view over a fresh load, with the stored sort cleared. The text is matched as
    ''' a substring of Code or Name. When it contains digits, those digits are also compared exactly
    ''' against SortOrder and ID.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim myView As New DataView 'For sorting 
        Try
            dt = objCostCenters.GetCostCenterDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        myView = New DataView
        myView.Table = dt
        myView.Sort = String.Empty
        Dim idSea As String = strSearch
        Dim regex As New Regex("[^0-9]")
        ' Keeps only the digits, so "AB-12" becomes "12" and also tests SortOrder = 12 and ID =
        ' 12. "abc" leaves no digits, so only the Code and Name tests remain.
        idSea = regex.Replace(idSea, "")
        Dim idInt As Integer
        ' If there are no digits, or the digits overflow Int32, TryParse fails and the SortOrder
        ' and ID conditions are left out of the filter.
        Dim bHasId As Boolean = Integer.TryParse(idSea, idInt)
        ' Escaped text goes inside the quoted LIKE literal. "O'Neil" becomes O''Neil, and "50%"
        ' becomes 50[%], so it matches a literal percent sign.
        Dim strFilterText As String = EscapeLikeValue(strSearch)
        myView.RowFilter = "Code LIKE '%" & strFilterText & "%'" & _
                         " Or Name LIKE '%" & strFilterText & "%'" & _
                         IIf(bHasId, " Or SortOrder in (" & idInt & ")" & _
                         " Or ID in (" & idInt & ")", "")
        Return myView
    End Function
    ''' <summary>
    ''' Makes user text literal inside a DataView RowFilter LIKE pattern. The wildcards % and *, and
    ''' the bracket characters themselves, are each wrapped in brackets, and a single quote is
    ''' doubled so it cannot close the string literal.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sbLike As New StringBuilder(value.Length)
        For Each c As Char In value
            Select Case c
                Case "["c, "]"c, "%"c, "*"c
                    sbLike.Append("[").Append(c).Append("]")
                Case "'"c
                    sbLike.Append("''")
                Case Else
                    sbLike.Append(c)
            End Select
        Next
        Return sbLike.ToString()
    End Function
    ''' <summary>
    ''' Quotes a CSV field only when it holds a comma, double quote, CR or LF, doubling any inner
    ''' quotes. Example: a,b becomes "a,b", and say "hi" becomes "say ""hi""".
    ''' </summary>
    Private Function CsvField(ByVal value As String) As String
        If value.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function
    ''' <summary>
    ''' Resets the form to "new record" mode: the fields are emptied, the second status item is
    ''' selected, the grid selection and "IDExpr" are cleared, and only the save buttons are shown.
    ''' </summary>
    Private Sub ClearValue()

        txtID.Text = ""
        txtCode.Text = ""
        txtName.Text = ""
        txtSortOrder.Text = ""
        radStatus.SelectedIndex = 1
        grd.SelectedIndex = -1

        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads one cost center by its key and fills the form, then switches the buttons to edit mode.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objCostCenter = objCostCenters.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' A stored ID or SortOrder of 0 is shown as an empty box; GetValuse maps an empty box back
        ' to 0, so the round trip is stable.
        txtID.Text = IIf(objCostCenter.ID = 0, "", objCostCenter.ID)
        txtCode.Text = objCostCenter.Code.ToString()
        txtName.Text = objCostCenter.Name.ToString()
        txtSortOrder.Text = IIf(objCostCenter.SortOrder = 0, "", objCostCenter.SortOrder)
        Call SetValuesStatus(objCostCenter.StatusId.ToString())


        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The name is JavaScript-string-encoded, so quotes in it cannot break the confirm() call;
        ' a false result from the dialog stops the postback.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete CostCenter named " & HttpUtility.JavaScriptStringEncode(objCostCenter.Name) & " ?')"
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty search box rebinds the unfiltered, sorted view instead of the search view.
        If strSearch.Length > 0 Then
            grd.DataSource = BindGrid(strSearch)
        Else
            grd.DataSource = BindGrid()
        End If
        grd.DataBind()
        Call ClearValue()
    End Sub
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
#Region "Load Class from Dataase"
    ''' <summary>
    ''' Reloads the stored record before overwriting it, so properties the form doesn't show keep
    ''' their saved values. It does nothing when no row is selected.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not Me.ViewState("IDExpr") Is Nothing Then
            'update
            Try
                objCostCenter = objCostCenters.GetById(Me.ViewState("IDExpr").ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            ' The form values must be copied onto the reloaded object before SaveValues, which
            ' persists objCostCenter as it stands.
            GetValuse(True)
            Call SaveValues()
            Call ClearValue()
            upAddIn.Visible = False
            Call DataGrid()
            grd.Focus()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Call ClearValue()
        upAddIn.Visible = False
    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Call ClearValue()
        ' Proposes the next ID as one more than what IDCheck returns for the account; for example,
        ' 7 gives 8.
        Dim ID As Integer = objCostCenters.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
        txtID.Text = ID.ToString()

        upAddIn.Visible = True
    End Sub
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        'Delete 
        If Not Me.ViewState("IDExpr") Is Nothing Then
            Try
                ' The record is not removed here. SetStatusGUID returns it with a fixed status
                ' GUID, and that object is then saved like any edit.
                objCostCenter = objCostCenters.SetStatusGUID(Me.ViewState("IDExpr").ToString(), "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            Call SaveValues()
            Call ClearValue()
            upAddIn.Visible = False
            Call DataGrid()
            grd.Focus()
        End If
    End Sub
#End Region
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        Call GetValuse()
        Call SaveValues()
        Call ClearValue()

        upAddIn.Visible = False
        Call DataGrid()
        grd.Focus()
    End Sub
    ''' <summary>
    ''' Like imgSave, but the panel stays open and the next ID is pre-filled, so several cost
    ''' centers can be entered in a row.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        Call GetValuse()
        Call SaveValues()
        Call ClearValue()
        Dim ID As Integer = objCostCenters.IDCheck(Session("ses_objEmployee").AccountId.ToString()) + 1
        txtID.Text = ID.ToString()
        Call DataGrid()
    End Sub
    ''' <summary>
    ''' Copies the form into objCostCenter. With "IDExpr" set, it edits: it keeps the key, swaps in
    ''' the object returned by SetStatusGUID when the status radio differs, and stamps modifier and
    ''' time. Without "IDExpr", it creates: it stamps status, status date, creator and creation
    ''' time.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If Not Me.ViewState("IDExpr") Is Nothing Then
            objCostCenter.CostCenterId = New Guid(Me.ViewState("IDExpr").ToString())
            ' When SetStatusGUID replaces the object, every assignment below lands on the returned
            ' object, not the one loaded earlier.
            If objCostCenter.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objCostCenter = objCostCenters.SetStatusGUID(Me.ViewState("IDExpr").ToString(), radStatus.SelectedItem.Value)
            End If
            ' Times are the server's Now converted into the employee's own time zone; an unknown
            ' zone id makes FindSystemTimeZoneById throw.
            objCostCenter.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objCostCenter.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
        Else
            objCostCenter.StatusId = New Guid(radStatus.SelectedItem.Value)
            objCostCenter.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objCostCenter.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
            objCostCenter.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objCostCenter.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())

        ' Empty boxes are stored as 0; any other text is converted implicitly.
        objCostCenter.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objCostCenter.Code = txtCode.Text.ToString
        objCostCenter.Name = txtName.Text.ToString
        objCostCenter.SortOrder = IIf(txtSortOrder.Text = "", 0, txtSortOrder.Text)

    End Sub

    Private Sub SaveValues()
        Try
            ' Only TTS.TSException is caught and sent to the error page; any other exception from
            ' Save is left to propagate.
            objCostCenters.Save(objCostCenter, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

#Region "Export"
    ''' <summary>
    ''' The Word, Excel and PDF exports all render every row, unpaged, into a throwaway WebControls
    ''' DataGrid as HTML. Word and Excel receive that HTML under a .doc or .xls name, and PDF
    ''' converts it.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click

        ' Current is HttpContext.Current, through the imported HttpContext class.
        Dim response As HttpResponse = Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-word "
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim myDataGrid As New DataGrid
                Try
                    myDataGrid.DataSource = objCostCenters.GetCostCenterDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                myDataGrid.DataBind()
                myDataGrid.RenderControl(hw)
                response.Write(sw.ToString())
                ' Response.End stops the request after the file is written, so no page markup is
                ' appended to the download.
                response.End()
            End Using
        End Using
    End Sub

    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim response As HttpResponse = Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/vnd.ms-excel"
        response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim myDataGrid As New DataGrid
                Try
                    myDataGrid.DataSource = objCostCenters.GetCostCenterDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                myDataGrid.DataBind()
                myDataGrid.RenderControl(hw)
                response.Write(sw.ToString())
                response.End()
            End Using
        End Using
    End Sub

    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click

        Dim response As HttpResponse = Current.Response
        response.Clear()
        response.Charset = ""
        response.ContentType = "application/pdf"
        response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                'To Export all pages
                Dim myDataGrid As New DataGrid
                Try
                    myDataGrid.DataSource = objCostCenters.GetCostCenterDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response.Redirect("ErrorPage.aspx")
                End Try
                myDataGrid.DataBind()
                myDataGrid.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                ' A4 page with 10-point margins on every side except the bottom, which is 0.
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached to the output stream before Open, and the HTML
                ' parsed before Close finishes the file.
                PdfWriter.GetInstance(pdfDoc, response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                response.End()

            End Using
        End Using
    End Sub


    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dtEvents As New DataTable
        Dim sb As New StringBuilder

        Try
            dtEvents = objCostCenters.GetCostCenterDataTable(True, "", 0, "", "", 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Each field, including the last in a row, is followed by a comma, and rows end with CR
        ' LF; the header row takes the query's column names.
        For k As Integer = 0 To dtEvents.Columns.Count - 1
            'add separator
            sb.Append(CsvField(dtEvents.Columns(k).ColumnName) + ","c)
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dtEvents.Rows.Count - 1
            For k As Integer = 0 To dtEvents.Columns.Count - 1
                'add separator
                sb.Append(CsvField(dtEvents.Rows(i)(k).ToString) + ","c)
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next

        ' Flush sends the buffered CSV before Response.End stops the page from adding anything
        ' more.
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
#End Region

End Class
