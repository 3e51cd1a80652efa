' Lists, searches, sorts, adds, edits and status-changes payment methods for the account of the
' signed-in employee, and exports the list as Word, Excel, PDF or CSV. Every grid binding, search
' and export re-queries GetPaymentMethodDataTable with the session's AccountId and a join to
' tblStatus. Selecting a grid row loads the record into the form and stores its key in
' ViewState("IDExpr"). That key decides whether GetValuse prepares an update or an insert before
' SaveValues persists the shared objPaymentMethod. Sort column and direction live in ViewState, so
' they survive postbacks until a different column is clicked.
Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.IO
Imports itextsharp.text.pdf
Imports System.Text
Imports itextsharp.text.html.simpleparser
Imports itextsharp.text
Imports System.Text.RegularExpressions

Public Class PaymentMethod
    Inherits System.Web.UI.Page
    Private GeneralPreferences As New GeneralPreferences
    ''' <summary>
    ''' The page fills GeneralPreferences from this repository on every request, keyed by the
    ''' session account.
    ''' </summary>
    Private GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Shared by SetValue, GetValuse, imgupdate, imgDelete and SaveValues; each handler refills it
    ''' before saving, because page fields do not persist between postbacks.
    ''' </summary>
    Private objPaymentMethod As New TTS.PaymentMethod
    Private objPaymentMethods As New PaymentMethods
    ''' <summary>
    ''' Passed unchanged to Utilities.GetStatus when the status radio list is filled.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Replaced by each query; BindGrid builds its DataView over whatever table the latest query
    ''' returned.
    ''' </summary>
    Private dt As DataTable = New DataTable

    ''' <summary>
    ''' Column list for the on-screen grid; it keeps PaymentMethodId, which the exports leave out.
    ''' </summary>
    Private strField() As String = {"tblPaymentMethod.PaymentMethodId",
                                    "tblPaymentMethod.ID",
                                    "tblPaymentMethod.Name",
                                    "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Column list for all four exports, so exported files hold only ID, Name and StatusName.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblPaymentMethod.ID",
                                             "tblPaymentMethod.Name",
                                             "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The outer join keeps payment methods that have no matching status row; their StatusName
    ''' comes back null.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblPaymentMethod.StatusId = tblStatus.StatusId"}


#Region " Page Event"

    ''' <summary>
    ''' Every request checks the session, sets the tags and loads preferences; the grid and status
    ''' list are only built on the first load, and after that they come from view state or from the
    ''' handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '----- Check Permission / Session -----
        If Session("ses_object_type") Is Nothing Then
            ' Response.End stops the request here, so nothing below runs without a session object
            ' type.
            Response.Redirect("Login.aspx") : Response.End()
        End If
        '----- Check Permission / Session -----

        '-- Call LoadTag Sub --
        LoadTag()

        '-- Re-initial table --
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' -- SET SESSION PREFERENCE GENERAL --
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        ' Binding only on the first load keeps postback events such as paging, sorting and
        ' selection from being overwritten before their handlers run.
        If Not IsPostBack Then

            '-- SET PAGE SIZE GRID --
            Grd.PageSize = GeneralPreferences.PageSize().Size

            '-- Write Last Page Name to Tag Navigation --
            Dim tagNavigation As NavigationTag = Page.FindControl("tagNavigation")
            tagNavigation.AddLink("Payment Method", "PaymentMethod.aspx")

            '-- Set Menu --
            Dim tagMenu As MenuTag = Page.FindControl("tagMenu")
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Expense Setup"
            tagMenu.strMenuSub = "Payment Method"

            '--DataGrid--
            DataGrid()

            '--FillStatusRadioList--
            FillStatusRadioList()

        End If

        ' Hidden again on every request, whatever the markup sets.
        LabID.Visible = False

    End Sub

#End Region

#Region " Form Setup "

    ''' <summary>
    ''' Runs before the postback check, so the header texts and file privileges are applied on every
    ''' request.
    ''' </summary>
    Private Sub LoadTag()

        '-- Set Tag StartTags --
        Dim tagStartTags As StartTags = Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()


        '-- Set Tag Header --
        Dim tagHeader As HeaderTag = Page.FindControl("tagHeader")
        tagHeader.strHeader = "Payment Methods"       '-- Edit this line --'

        '-- Set Tag Form A --
        Dim tagFormA As FormTagA = Page.FindControl("tagFormA")
        tagFormA.strHeader = "Payment Method"         '-- Edit this line --'

        '-- Set Tag Form C --
        Dim tagFormC As FormTagC = Page.FindControl("tagFormC")
        tagFormC.strHeader = "Payment Methods"  '-- Edit this line --'

    End Sub

#End Region

#Region " Form Data Selecttion "

    ''' <summary>
    ''' Binds the status radio list; a failed lookup sends the user to the error page with the
    ''' exception left in session.
    ''' </summary>
    Private Sub FillStatusRadioList()

        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList

        Try
            arrStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' The first status is preselected when the list is first filled; ClearValue later resets
        ' the selection to index 1.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Linear scan over the radio items; if no value matches, the previous selection is kept.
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

#End Region

#Region " DataGrid "

    ''' <summary>
    ''' Rebinds the grid with the full unsorted, unfiltered list and shows the empty-list message
    ''' when nothing comes back.
    ''' </summary>
    Private Sub DataGrid()

        Try
            ' The 1/1/1900 dates and empty strings are passed unchanged in every call to this
            ' query on this page; only the account and column list vary.
            dt = objPaymentMethods.GetPaymentMethodDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        ' Zero rows shows "(No Payment Method found)" under the grid instead of an empty table.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Payment Method found)"
        Else
            lblNoRecordMessage.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Paging rebinds through BindGrid() with no search text, so an active search filter is dropped
    ''' while the stored sort is kept; the search box and form are cleared to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        Call ClearValue()
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' The row's data key is used twice: to load the record into the form and as the ViewState key
    ''' that puts GetValuse into update mode.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        Call SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Sort state toggles per column: clicking Name sets " ASC", clicking Name again gives " DESC",
    ''' and clicking another column starts that column at " ASC" again.
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting

        ' Both ViewState values start as Nothing, so the first click on any column takes the Else
        ' branch.
        If (Me.ViewState("sortExpr") = e.SortExpression) Then
            If (Me.ViewState("sortExprType") IsNot Nothing) Then

                If (Me.ViewState("sortExprType") = " DESC") Then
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

        Call ClearValue()
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Re-queries and applies the stored sort by joining the column and direction, for example
    ''' "Name" &amp; " DESC" gives "Name DESC"; with no stored sort it returns the table's default
    ''' view.
    ''' </summary>
    Private Function BindGrid() As DataView

        Dim dv As New DataView

        Try
            dt = objPaymentMethods.GetPaymentMethodDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Me.ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView()
            dv.Table = dt
            dv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")

        Else
            dv = dt.DefaultView
        End If

        Return dv

    End Function

    ''' <summary>
    ''' Filtered variant used by the search button; it sets Sort to empty, so the stored column sort
    ''' is not applied to search results.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView

        Dim dv As DataView = New DataView

        Try
            dt = objPaymentMethods.GetPaymentMethodDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty


        Dim strText As String = strSearch
        ' Only the digits of the search text are kept for the ID match: "ab12c" becomes "12", and
        ' 12 is matched against the ID column.
        Dim regex As New Regex("[^0-9]")

        strText = regex.Replace(strText, "")
        Dim number As Integer
        ' When no digits remain, or the digits overflow Integer, TryParse leaves number at 0, so
        ' the filter tests "ID in (0)".
        Integer.TryParse(strText, number)

        Dim strFilterValue As String = EscapeFilterValue(strSearch)

        ' A row passes if its name or status name contains the escaped text, or if its ID equals
        ' the number taken from the text.
        dv.RowFilter = "Name LIKE '%" & strFilterValue & "%' Or StatusName LIKE '%" & strFilterValue & "%' Or ID in (" & number & ")"

        Return dv

    End Function

    ''' <summary>
    ''' Makes raw search text safe to use as a literal inside a RowFilter LIKE pattern.
    ''' </summary>
    Private Function EscapeFilterValue(ByVal strValue As String) As String
        Dim sb As New StringBuilder

        For Each ch As Char In strValue
            Select Case ch
                ' Bracketing makes these characters literal in a LIKE pattern, so "50%" becomes
                ' "50[%]" and only matches a real percent sign.
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next

        Return sb.ToString
    End Function

#End Region

#Region " Button Event "

    ''' <summary>
    ''' Returns the form to add mode: clears the fields, drops the selected row and the stored key,
    ''' and swaps the buttons from update/delete to save/save-more.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtName.Text = ""
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1

        ' Without the stored key, the next GetValuse call takes the insert branch.
        Me.ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub

    ''' <summary>
    ''' Loads one record into the form and switches the buttons to edit mode.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)

        '----- Get Object -----'
        Try
            objPaymentMethod = objPaymentMethods.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' An ID of 0 is shown as an empty text box.
        txtID.Text = IIf(objPaymentMethod.ID = 0, "", objPaymentMethod.ID)
        txtName.Text = objPaymentMethod.Name.ToString
        SetValuesStatus(objPaymentMethod.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The name is JavaScript-encoded so quotes in it cannot end the confirm string early.
        imgDelete.Attributes("onclick") = "javascript:return " & "confirm('Delete PaymentMethod named " & HttpUtility.JavaScriptStringEncode(objPaymentMethod.Name) & " ?')"

    End Sub

    ''' <summary>
    ''' Empty search text gives the full sorted list; any other text gives the filtered, unsorted
    ''' view. Either way the form is then reset.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()

        Call ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

#Region " Form A "

    ''' <summary>
    ''' Reloads the stored record by its key so fields the form does not cover keep their saved
    ''' values, then overlays the form values, saves, resets the form and refreshes the grid.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click

        If Not Me.ViewState("IDExpr") Is Nothing Then
            Try
                objPaymentMethod = objPaymentMethods.GetById(Me.ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            Call GetValuse(True)
            Call SaveValues()
            Call ClearValue()

            upAddIn.Visible = False

            '--DataGrid--
            Call DataGrid()

            Grd.Focus()
        End If

    End Sub

    '____ Cancel ________________________________________________________________
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Call ClearValue()
        upAddIn.Visible = False

    End Sub

    ''' <summary>
    ''' Opens the form in insert mode with a proposed ID: the value IDCheck returns for the account
    ''' plus one, so 7 gives 8.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Call ClearValue()

        Dim iMaxID As Integer = objPaymentMethods.IDCheck(Session("ses_objEmployee").AccountId.ToString)
        iMaxID = iMaxID + 1
        txtID.Text = iMaxID.ToString

        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Only acts when a row is selected; it assigns a fixed status id through SetStatusGUID and
    ''' saves the object that call returns.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click

        If Not Me.ViewState("IDExpr") Is Nothing Then

            Try
                objPaymentMethod = objPaymentMethods.SetStatusGUID(Me.ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            Call SaveValues()
            Call ClearValue()

            upAddIn.Visible = False

            '--DataGrid--
            Call DataGrid()

            Grd.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Insert path: GetValuse sees no stored key because ClearValue or btnAdd removed it, so it
    ''' fills creation fields; the panel is then hidden and the grid rebuilt.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click

        Call GetValuse()
        Call SaveValues()
        Call ClearValue()

        upAddIn.Visible = False

        '--DataGrid--
        Call DataGrid()

        Grd.Focus()

    End Sub

    ''' <summary>
    ''' Like save, but keeps the panel open and proposes the next ID again so several records can be
    ''' entered in a row.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click

        Call GetValuse()
        Call SaveValues()
        Call ClearValue()

        ' IDCheck is queried after the save, so the record just added counts toward the proposed
        ' next ID.
        Dim iMaxID As Integer = objPaymentMethods.IDCheck(Session("ses_objEmployee").AccountId.ToString)
        iMaxID = iMaxID + 1
        txtID.Text = iMaxID.ToString
        DataGrid()
    End Sub

#End Region

    ''' <summary>
    ''' Copies the form into objPaymentMethod; the stored key picks update mode (modification stamp)
    ''' or insert mode (status, creation and status-change stamps). All timestamps are the server
    ''' time converted to the employee's time zone.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        ' Update mode expects objPaymentMethod to have been reloaded from the store first, as
        ' imgupdate does.
        If Not Me.ViewState("IDExpr") Is Nothing Then

            '----- Update Mode -----
            objPaymentMethod.PaymentMethodId = New Guid(Me.ViewState("IDExpr").ToString)
            ' Only a changed status calls SetStatusGUID; the object it returns replaces the
            ' current one, and the fields below are then set on it.
            If Not objPaymentMethod.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objPaymentMethod = objPaymentMethods.SetStatusGUID(Me.ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            objPaymentMethod.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objPaymentMethod.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)

        Else

            '----- Insert Mode -----
            objPaymentMethod.StatusId = New Guid(radStatus.SelectedItem.Value)
            objPaymentMethod.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objPaymentMethod.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)

            objPaymentMethod.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

        End If

        '----- Set Default Value -----
        objPaymentMethod.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' An empty ID box stores 0; otherwise the text is handed to the ID property as is.
        objPaymentMethod.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objPaymentMethod.Name = txtName.Text.ToString

    End Sub

    ''' <summary>
    ''' Persists objPaymentMethod; a TSException goes to the error page, while other exception types
    ''' are not caught here.
    ''' </summary>
    Private Sub SaveValues()

        '-- Save Data --
        Try
            objPaymentMethods.Save(objPaymentMethod, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Returns Guid.Empty when the list has no items; otherwise it parses the selected value as a
    ''' Guid.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid

        Dim strGuid As Guid

        If dd.Items.Count > 0 Then
            strGuid = New Guid(dd.SelectedItem.Value)
        End If

        Return strGuid

    End Function

#End Region

#Region " Export "

    ''' <summary>
    ''' Writes the grid's HTML, rendered from a throwaway DataGrid, straight into the response under
    ''' a Word content type.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()

        objResponse.Charset = ""
        ' The Word and Excel exports send HTML markup with an Office content type and a .doc or
        ' .xls name.
        objResponse.ContentType = "application/vnd.ms-word "

        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw = New StringWriter()
            Using hw = New HtmlTextWriter(sw)

                Dim dg As New DataGrid

                Try
                    dg.DataSource = objPaymentMethods.GetPaymentMethodDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                ' Response.End stops the page here, so no page markup is added after the exported
                ' HTML.
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, served as GridViewExport.xls.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw = New System.IO.StringWriter()
            Using hw = New HtmlTextWriter(sw)
                Dim dg As DataGrid = New DataGrid()

                'bind the datatable to the DataGrid
                Try
                    dg.DataSource = objPaymentMethods.GetPaymentMethodDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()

                'Write it back to the client
                dg.RenderControl(hw)
                objResponse.Write(sw.ToString())
                objResponse.End()

            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Renders the grid to HTML, then has iTextSharp's HTMLWorker parse that HTML into a PDF
    ''' written directly to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw = New System.IO.StringWriter()
            Using hw = New HtmlTextWriter(sw)
                Dim dg As DataGrid = New DataGrid()
                'bind the datatable to the DataGrid
                Try
                    dg.DataSource = objPaymentMethods.GetPaymentMethodDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                'Write it back to the client
                dg.RenderControl(hw)
                Dim sr = New StringReader(sw.ToString())
                ' A4 page with 10-point left, right and top margins and no bottom margin.
                Dim pdfDoc = New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser = New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                ' The document must be closed before the flush so the finished PDF reaches the
                ' stream.
                pdfDoc.Close()
                objResponse.Flush()
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds CSV by hand: a header line of column names, then one line per row, each line ending
    ''' in CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click

        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtEvents As New DataTable
        Dim sb As New StringBuilder

        '-- Get Data --
        Try
            ' On failure dtEvents stays an empty table, so no fields are written.
            dtEvents = objPaymentMethods.GetPaymentMethodDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        '-- Export Data --
        For i As Integer = 0 To dtEvents.Columns.Count - 1
            ' A comma follows every field, including the last one on each line.
            sb.Append(CsvField(dtEvents.Columns(i).ColumnName) + ",")
        Next
        sb.Append(vbCrLf)
        For i As Integer = 0 To dtEvents.Rows.Count - 1
            For k As Integer = 0 To dtEvents.Columns.Count - 1
                sb.Append(CsvField(dtEvents.Rows(i)(k).ToString) + ",")
            Next
            sb.Append(vbCrLf)

        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Quotes a field only when it contains a comma, quote, CR or LF, doubling inner quotes: a,"b"
    ''' becomes "a,""b""".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

#End Region

End Class
