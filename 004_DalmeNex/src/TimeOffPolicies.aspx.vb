' Runs the page that lists, searches, sorts, adds, edits and deletes time-off policies for the
' signed-in employee's account, edits each policy's per-type detail rows, and exports the list to
' Word, Excel, PDF or CSV. Grd lists policies; selecting a row stores its id in
' ViewState("IDExpr"), which switches the form and the detail grid grdTimeOffType from add mode to
' edit mode, and ClearValue removes it to return to add mode. A save runs in a fixed order:
' GetValuse copies the form into the shared objTimeOffPolicies, SaveValues stores it and replaces
' it with the returned object, and SaveTimeOffPoliciesDetails then writes one detail per grid row
' using that object's id. Failures in the wrapped data calls put the exception in session and
' redirect to ErrorPage.aspx.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports TTS
Public Class TimeOffPolicies
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Policy being added or edited. A page instance is built per request, so this and the other
    ''' fields start fresh on every postback; only ViewState carries the selected id between
    ''' requests.
    ''' </summary>
    Dim objTimeOffPolicies As TTS.TimeOffPolicy = New TTS.TimeOffPolicy
    Dim objTimeOffPoliciess As TTS.TimeOffPolicys = New TTS.TimeOffPolicys
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Last table loaded by DataGrid or BindGrid. The CSV export declares its own local table with
    ''' the same name instead of using this one.
    ''' </summary>
    Dim dt As DataTable = New DataTable()
    Dim objTimeOffType As TimeOffType = New TimeOffType
    Dim objTimeOffTypes As TimeOffTypes = New TimeOffTypes()
    Dim colTimeOffTypes As ArrayList = New ArrayList
    Dim objEmployeeTimeOffPolicyDetails As TTS.TimeOffPolicyDetials = New TTS.TimeOffPolicyDetials()
    ''' <summary>
    ''' Detail rows of the selected policy, filled by DataGridTimeOffType and by the delete handler.
    ''' </summary>
    Dim colEmployeeTimeOffPolicyDetails As ArrayList = New ArrayList
    'for download start
    Dim strField() As String = {"tblTimeOffPolicy.TimeOffPolicyId", "tblTimeOffPolicy.Name", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns without the id, so exported files show only name and status.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblTimeOffPolicy.Name", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' A left outer join keeps policies that have no matching status row; their StatusName is null.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblTimeOffPolicy.StatusId = tblStatus.StatusId"}
    'for download end

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Requests without a session object go to the login page before any control is touched.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on every request, postbacks included, so header texts and file privileges are set
        ' each time.
        LoadTag()

        ' Registered on every request so the responsive-table script runs again after each
        ' postback.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' First load only: navigation, menu and the initial binds. On postbacks the event handlers
        ' rebind what they change.
        If Not IsPostBack Then
            Dim objTNavigation As NavigationTag = Page.FindControl("tagNavigation")
            objTNavigation.AddLink("TimeOff Policies", "TimeOffPolicies.aspx")

            Dim objTMenu As MenuTag = Page.FindControl("tagMenu")
            objTMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            objTMenu.strMenuItem = "Time Off Setup"
            objTMenu.strMenuSub = "Time Off Policy"

            DataGrid()
            FillStatusRadioList()
            ' IDExpr is not set yet on first load, so this builds the add-mode template rows.
            DataGridTimeOffType()
        End If
    End Sub

    Private Sub LoadTag()
        Dim objTStartTags As StartTags = Page.FindControl("tagStartTags")
        objTStartTags.SetFilePrivileges()

        Dim objTHeader As HeaderTag = Page.FindControl("tagHeader")
        objTHeader.strHeader = "Time Off Policies"

        Dim objTFormA As FormTagA = Page.FindControl("tagFormA")
        objTFormA.strHeader = "Time Off Policy"

        Dim objFormTagC As FormTagC = Page.FindControl("tagFormC")
        objFormTagC.strHeader = "Time Off Policies"
    End Sub

    Private Sub DataGrid()
        Try
            ' Only the account id and the column and join lists carry values; the other arguments
            ' are empty strings or the 1/1/1900 date used as a placeholder throughout this page.
            dt = objTimeOffPoliciess.GetTimeOffPolicyDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result shows the "not found" label in place of rows.
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Time Off Policies found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    Private Sub FillStatusRadioList()
        Dim objStatus As TTS.Status = New TTS.Status
        Dim colStatuss As ArrayList = New ArrayList()

        Try
            colStatuss = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = colStatuss
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Selects the first status before binding; ClearValue later selects the second item
        ' instead.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        ' BindGrid() keeps the stored sort but drops any search filter, so the search box is
        ' cleared to match.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ' Changing page cancels any edit and returns the detail grid to add mode.
        ClearValue()
        txtSearch.Text = ""
        DataGridTimeOffType()
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' SetValue loads the policy first, IDExpr is stored next, and DataGridTimeOffType runs
        ' last because it reads IDExpr to choose edit mode.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
        DataGridTimeOffType()
    End Sub

    ''' <summary>
    ''' Loads one policy by id into the form and switches the buttons to update/delete.
    ''' </summary>
    Private Sub SetValue(ByVal nID As String)
        Try
            objTimeOffPolicies = objTimeOffPoliciess.GetById(nID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtTimeOffPolicy.Text = objTimeOffPolicies.Name
        SetValuesStatus(objTimeOffPolicies.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' JavaScriptStringEncode escapes quotes and backslashes in the name so they cannot end the
        ' confirm string early.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete TimeOffPolicies named " & HttpUtility.JavaScriptStringEncode(objTimeOffPolicies.Name) & " ?')"
    End Sub

    ''' <summary>
    ''' Returns the form to add mode: empty name, no selected row, no IDExpr, save buttons shown.
    ''' </summary>
    Private Sub ClearValue()
        txtTimeOffPolicy.Text = ""
        ' Selects the second status item; setting an index beyond the list's items throws an
        ' ArgumentOutOfRangeException.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        Me.ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Linear scan for the item whose value equals the status id; if none matches, the current
    ''' selection is left unchanged.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal nStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If nStatusId = radStatus.Items(i).Value Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clicking a new column sorts it ascending; clicking the same column again flips the
    ''' direction. Example: Name gives "Name ASC", Name again gives "Name DESC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If Me.ViewState("sortExpr") = e.SortExpression Then
            ' If the same column is clicked while no direction is stored, the direction stays
            ' unset and the sort uses the column alone.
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
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
        DataGridTimeOffType()
    End Sub

    ''' <summary>
    ''' Reloads all policies and applies the sort stored in ViewState, if any.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As DataView = New DataView

        Try
            dt = objTimeOffPoliciess.GetTimeOffPolicyDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not (Me.ViewState("sortExpr") Is Nothing) Then
            dv = New DataView
            dv.Table = dt
            ' The stored direction begins with a space, so "Name" & " ASC" forms the valid sort
            ' string "Name ASC".
            dv.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Reloads all policies and filters them in memory by the search text.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As DataView = New DataView

        Try
            dt = objTimeOffPoliciess.GetTimeOffPolicyDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView
        dv.Table = dt
        ' Search results ignore the stored sort column.
        dv.Sort = String.Empty
        Dim strFilterValue As String = EscapeLikeValue(strSearch)
        ' Matches the text anywhere in either column. Example: searching 50% gives Name LIKE
        ' '%50[%]%' Or StatusName LIKE '%50[%]%'.
        dv.RowFilter = "Name  LIKE '%" & strFilterValue & "%' Or StatusName  LIKE '%" & strFilterValue & "%' "
        Return dv
    End Function

    ''' <summary>
    ''' Makes user text literal inside a DataView LIKE pattern: brackets, * and % are wrapped in
    ''' brackets, and a single quote is doubled. Example: O'Brien* becomes O''Brien[*].
    ''' </summary>
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sb As StringBuilder = New StringBuilder()
        For Each ch As Char In strValue
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty search box falls back to the unfiltered, sorted list.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ' ClearValue does not touch txtSearch, so the search text stays visible after the search.
        ClearValue()

        DataGridTimeOffType()
    End Sub

    ''' <summary>
    ''' Leaves add/edit mode and hides the form panel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Opens an empty form in add mode with one template row per time-off type.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
        DataGridTimeOffType()
    End Sub

    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgDelete.Click
        ' Runs only while a policy is selected.
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                ' Sets a fixed status GUID on the policy; the same GUID is then written to every
                ' one of its detail rows.
                objTimeOffPolicies = objTimeOffPoliciess.SetStatusGUID(Me.ViewState("IDExpr").ToString(), "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            ' Stores the object returned by SetStatusGUID.
            SaveValues()

            Dim _TimeOffPolicyDetail As TimeOffPolicyDetial = New TimeOffPolicyDetial
            ' Loads every detail row of the selected policy so each can get the same status.
            colEmployeeTimeOffPolicyDetails = objEmployeeTimeOffPolicyDetails.GetTimeOffPolicyDetials(True, "", Me.ViewState("IDExpr").ToString(), "", #1/1/1900#, 0, 0, "", "", 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "")
            For Each _TimeOffPolicyDetail In colEmployeeTimeOffPolicyDetails
                _TimeOffPolicyDetail.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                ' Server local time converted into the employee's time zone, as for every date
                ' stamp on this page.
                _TimeOffPolicyDetail.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                SaveTimeOffPoliciesDetail(_TimeOffPolicyDetail)
            Next

            ' After the delete the form is closed and the grid reloaded, so the list shows the new
            ' status.
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Add path: copy form, save policy, then save the detail rows, which need the id that
    ''' SaveValues leaves on objTimeOffPolicies.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        SaveTimeOffPoliciesDetails()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Stores the policy and leaves upAddIn as it is, so another policy can be entered straight
    ''' away.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        If Me.ViewState("IDExpr") IsNot Nothing Then
            Try
                ' Reloads the stored policy so values not on the form keep what is saved before
                ' the form values are applied.
                objTimeOffPolicies = objTimeOffPoliciess.GetById(Me.ViewState("IDExpr").ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            GetValuse(True)
            SaveValues()
            SaveTimeOffPoliciesDetails()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Copies the form into objTimeOffPolicies; the branch is chosen by IDExpr, not by bEdit.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Me.ViewState("IDExpr") IsNot Nothing Then
            objTimeOffPolicies.TimeOffPolicyId = New Guid(Me.ViewState("IDExpr").ToString())
            ' The status is changed through SetStatusGUID only when the radio choice differs; that
            ' call returns a new object, which replaces the current one and receives the
            ' assignments that follow.
            If objTimeOffPolicies.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objTimeOffPolicies = objTimeOffPoliciess.SetStatusGUID(Me.ViewState("IDExpr").ToString(), radStatus.SelectedItem.Value)
            End If
            objTimeOffPolicies.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimeOffPolicies.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
        Else
            ' Add path: the status and its change date are set directly on the new object.
            objTimeOffPolicies.StatusId = New Guid(radStatus.SelectedItem.Value)
            objTimeOffPolicies.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            ' This is assigned on the add path only.
            objTimeOffPolicies.CreatedById = Session("ses_objEmployee").EmployeeId
        End If
        objTimeOffPolicies.Name = txtTimeOffPolicy.Text.ToString()
        ' Name and account are set in both modes; the account always comes from the session
        ' employee.
        objTimeOffPolicies.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
    End Sub

    ''' <summary>
    ''' Saves objTimeOffPolicies and replaces it with the object Save returns. Only TSException is
    ''' caught here; other exception types are not handled in this method.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objTimeOffPolicies = objTimeOffPoliciess.Save(objTimeOffPolicies, True, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Word export: renders the policy list as HTML through a DataGrid not placed on the page and
    ''' sends it as a .doc attachment.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim context As HttpContext = HttpContext.Current
        context.Response.Clear()
        context.Response.Charset = ""
        context.Response.ContentType = "application/vnd.ms-word "
        context.Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using stringWrite As New System.IO.StringWriter()
            Using htmlWrite As New HtmlTextWriter(stringWrite)
                Dim dgGrid As New DataGrid()
                Try
                    dgGrid.DataSource = objTimeOffPoliciess.GetTimeOffPolicyDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    context.Response.Redirect("ErrorPage.aspx")
                End Try
                dgGrid.DataBind()
                dgGrid.RenderControl(htmlWrite)
                context.Response.Write(stringWrite.ToString())
                ' Response.End stops the rest of the page lifecycle so only the grid HTML reaches
                ' the file.
                context.Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Excel export, identical to the Word export apart from the content type and file name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim context As HttpContext = HttpContext.Current
        context.Response.Clear()
        context.Response.Charset = ""
        context.Response.ContentType = "application/vnd.ms-excel"
        context.Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using stringWrite As New System.IO.StringWriter()
            Using htmlWrite As New HtmlTextWriter(stringWrite)
                Dim dgGrid As New DataGrid()
                Try
                    dgGrid.DataSource = objTimeOffPoliciess.GetTimeOffPolicyDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    context.Response.Redirect("ErrorPage.aspx")
                End Try
                dgGrid.DataBind()
                dgGrid.RenderControl(htmlWrite)
                context.Response.Write(stringWrite.ToString())
                context.Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' PDF export: renders the same HTML and parses it into a PDF with iTextSharp's HTMLWorker.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim context As HttpContext = HttpContext.Current
        context.Response.Clear()
        context.Response.Charset = ""
        context.Response.ContentType = "application/pdf"
        context.Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using stringWrite As New System.IO.StringWriter()
            Using htmlWrite As New HtmlTextWriter(stringWrite)
                Dim dgGrid As New DataGrid()
                Try
                    dgGrid.DataSource = objTimeOffPoliciess.GetTimeOffPolicyDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    context.Response.Redirect("ErrorPage.aspx")
                End Try
                dgGrid.DataBind()
                dgGrid.RenderControl(htmlWrite)
                Dim stringReader As New System.IO.StringReader(stringWrite.ToString())
                ' A4 page with 10-point left, right and top margins and no bottom margin.
                Dim doc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlParse As New iTextSharp.text.html.simpleparser.HTMLWorker(doc)
                ' The writer is bound to the response stream before Open, so the parsed content
                ' goes straight into the response.
                iTextSharp.text.pdf.PdfWriter.GetInstance(doc, context.Response.OutputStream)
                doc.Open()
                htmlParse.Parse(stringReader)
                ' Close finishes the PDF in the stream before Response.End ends the request.
                doc.Close()
                context.Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' CSV export of name and status, built in a StringBuilder and written in one piece.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt As DataTable = New DataTable()
        Dim sb As StringBuilder = New StringBuilder()
        Try
            dt = objTimeOffPoliciess.GetTimeOffPolicyDataTable(True, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Each column name is followed by a comma, the last included, and names are not quoted.
        For k As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName & ",")
        Next
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For j As Integer = 0 To dt.Columns.Count - 1
                ' Every value goes through CsvQuote and gets a trailing comma; each row ends with
                ' CR LF.
                sb.Append(CsvQuote(dt.Rows(i)(j).ToString) & ",")
            Next j
            sb.Append(vbCr & vbLf)
        Next i
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Quotes a value only if it holds a comma, quote, CR or LF, doubling inner quotes. Example:
    ''' a,"b" becomes "a,""b""".
    ''' </summary>
    Private Function CsvQuote(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' Edit mode binds the saved detail rows of the selected policy; add mode binds one unsaved
    ''' detail per time-off type of the account.
    ''' </summary>
    Private Sub DataGridTimeOffType()
        If Me.ViewState("IDExpr") IsNot Nothing Then
            colEmployeeTimeOffPolicyDetails = objEmployeeTimeOffPolicyDetails.GetTimeOffPolicyDetials(True, "", Me.ViewState("IDExpr").ToString(), "", #1/1/1900#, 0, 0, "", "", 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "")
            grdTimeOffType.DataSource = colEmployeeTimeOffPolicyDetails
        Else
            Dim arAddedTimeOffTypeId As ArrayList = New ArrayList()
            colTimeOffTypes = objTimeOffTypes.GetTimeOffTypes(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
            For Each objTimeOffType In colTimeOffTypes
                Dim objEmployeeTimeOffPolicyDetail As TimeOffPolicyDetial = New TimeOffPolicyDetial()
                objEmployeeTimeOffPolicyDetail.AccountId = objTimeOffType.AccountId
                objEmployeeTimeOffPolicyDetail.TimeOffTypeId = objTimeOffType.TimeOffTypeId
                ' New template rows get the same fixed status GUID that SaveTimeOffPoliciesDetails
                ' writes when a row's checkbox is checked.
                objEmployeeTimeOffPolicyDetail.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                arAddedTimeOffTypeId.Add(objEmployeeTimeOffPolicyDetail)
            Next
            grdTimeOffType.DataSource = arAddedTimeOffTypeId
        End If
        grdTimeOffType.DataBind()
        ' Row controls exist only after DataBind, so the dropdowns are filled afterwards, each
        ' preselected from the id in that row's hidden label.
        If (grdTimeOffType.Items.Count > 0) Then
            For i As Integer = 0 To grdTimeOffType.Items.Count - 1
                FillEarnPeriodDropDown(grdTimeOffType.Items.Item(i).FindControl("ddEarnPeriod"), CType(grdTimeOffType.Items.Item(i).FindControl("labEarnPeriodId"), Label).Text)
                FillResetAtDropDown(grdTimeOffType.Items.Item(i).FindControl("ddResetAt"), CType(grdTimeOffType.Items.Item(i).FindControl("labResetAtId"), Label).Text)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills one earn-period dropdown and preselects the item whose id equals Id; if several match,
    ''' the last one wins, and an empty Id leaves the default selection.
    ''' </summary>
    Private Sub FillEarnPeriodDropDown(ByVal dd As DropDownList, ByVal Id As String)
        Dim objEarnPeriod As EarnPeriod = New EarnPeriod
        Dim objEarnPeriods As EarnPeriods = New EarnPeriods
        Dim colEarnPeriods As ArrayList = New ArrayList
        colEarnPeriods = objEarnPeriods.GetEarnPeriods("", "")
        dd.DataSource = colEarnPeriods
        dd.DataValueField = "EarnPeriodId"
        dd.DataTextField = "Name"
        If (Not Id = Nothing) Then
            Dim index As Integer = 0
            For Each objEarnPeriod In colEarnPeriods
                If (objEarnPeriod.EarnPeriodId.ToString() = Id) Then
                    dd.SelectedIndex = index
                End If
                index += 1
            Next
        End If
        ' The index is set before DataBind, which applies it once the items are built.
        dd.DataBind()
    End Sub

    ''' <summary>
    ''' Same pattern as FillEarnPeriodDropDown for the reset-at list.
    ''' </summary>
    Private Sub FillResetAtDropDown(ByVal dd As DropDownList, ByVal Id As String)
        Dim objResetAt As ResetAt = New ResetAt
        Dim objResetAts As ResetAts = New ResetAts
        Dim colResetAts As ArrayList = New ArrayList
        colResetAts = objResetAts.GetResetAts("", "")
        dd.DataSource = colResetAts
        dd.DataValueField = "ResetAtId"
        dd.DataTextField = "Name"
        If (Not Id = Nothing) Then
            Dim index As Integer = 0
            For Each objResetAt In colResetAts
                If (objResetAt.ResetAtId.ToString() = Id) Then
                    dd.SelectedIndex = index
                End If
                index += 1
            Next
        End If
        dd.DataBind()
    End Sub

    ''' <summary>
    ''' Builds and saves one detail per row of grdTimeOffType from that row's controls.
    ''' </summary>
    Private Sub SaveTimeOffPoliciesDetails()
        Dim employeeTimeOffPolicyDetail As TimeOffPolicyDetial
        If (grdTimeOffType.Items.Count > 0) Then
            For i As Integer = 0 To grdTimeOffType.Items.Count - 1
                employeeTimeOffPolicyDetail = New TimeOffPolicyDetial()
                Dim txtEarnHours As TextBox = grdTimeOffType.Items.Item(i).FindControl("txtEarnHours")
                Dim ddEarnPeriod As DropDownList = grdTimeOffType.Items.Item(i).FindControl("ddEarnPeriod")
                Dim txtEffectiveDate As TextBox = grdTimeOffType.Items.Item(i).FindControl("txtEffectiveDate")
                Dim labTimeOffPolicyDetialId As Label = grdTimeOffType.Items.Item(i).FindControl("labTimeOffPolicyDetialId")
                Dim txtInitialSetToHours As TextBox = grdTimeOffType.Items.Item(i).FindControl("txtInitialSetToHours")
                Dim txtMaximumAvailableHour As TextBox = grdTimeOffType.Items.Item(i).FindControl("txtMaximumAvailableHour")
                Dim ddResetAt As DropDownList = grdTimeOffType.Items.Item(i).FindControl("ddResetAt")
                Dim txtResetHours As TextBox = grdTimeOffType.Items.Item(i).FindControl("txtResetHours")
                Dim labTimeOffTypeId As Label = grdTimeOffType.Items.Item(i).FindControl("labTimeOffTypeId")
                Dim chkStatus As CheckBox = grdTimeOffType.Items.Item(i).FindControl("chkStatus")
                employeeTimeOffPolicyDetail.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
                ' IIf evaluates both branches; a blank box becomes 0, and other text is converted
                ' implicitly under Option Strict Off.
                employeeTimeOffPolicyDetail.EarnHours = IIf(txtEarnHours.Text.Length > 0, txtEarnHours.Text, 0)
                employeeTimeOffPolicyDetail.EarnPeriodId = New Guid(ddEarnPeriod.SelectedItem.Value)
                employeeTimeOffPolicyDetail.EffectiveDate = IIf(txtEffectiveDate.Text.Length > 0, txtEffectiveDate.Text, #1/1/1900#)
                ' Uses the policy id left by SaveValues, so this method must run after it.
                employeeTimeOffPolicyDetail.TimeOffPolicyId = objTimeOffPolicies.TimeOffPolicyId
                employeeTimeOffPolicyDetail.InitialSetToHours = IIf(txtInitialSetToHours.Text.Length > 0, txtInitialSetToHours.Text, 0)
                employeeTimeOffPolicyDetail.MaximumAvailableHour = IIf(txtMaximumAvailableHour.Text.Length > 0, txtMaximumAvailableHour.Text, 0)
                ' Edit mode ties the detail to its saved row through the hidden id label; add mode
                ' stamps the creator and creation date instead.
                If (Me.ViewState("IDExpr") IsNot Nothing) Then
                    employeeTimeOffPolicyDetail.ModificationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    employeeTimeOffPolicyDetail.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                    employeeTimeOffPolicyDetail.TimeOffPolicyDetialId = New Guid(labTimeOffPolicyDetialId.Text)
                Else
                    employeeTimeOffPolicyDetail.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                    employeeTimeOffPolicyDetail.CreationDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                End If
                employeeTimeOffPolicyDetail.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                employeeTimeOffPolicyDetail.ResetAtId = New Guid(ddResetAt.SelectedItem.Value)
                employeeTimeOffPolicyDetail.ResetHours = IIf(txtResetHours.Text.Length > 0, txtResetHours.Text, 0)
                employeeTimeOffPolicyDetail.TimeOffTypeId = New Guid(labTimeOffTypeId.Text)
                ' Checked maps to the same status GUID given to new template rows; unchecked maps
                ' to a second fixed GUID.
                employeeTimeOffPolicyDetail.StatusId = IIf(chkStatus.Checked, New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968"), New Guid("c641060a-18cc-4b9d-8ff5-c4a602d22477"))
                SaveTimeOffPoliciesDetail(employeeTimeOffPolicyDetail)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves one detail row; only TSException is caught and redirected.
    ''' </summary>
    Private Sub SaveTimeOffPoliciesDetail(ByVal objEmployeeTimeOffPolicyDetail As TimeOffPolicyDetial)
        Try
            objEmployeeTimeOffPolicyDetails.Save(objEmployeeTimeOffPolicyDetail, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Shows a date only when its year is after 1900, so the 1/1/1900 placeholder written for an
    ''' empty effective date displays as an empty string.
    ''' </summary>
    Public Function GetDateDisplay(ByVal dtDate As Date) As String
        Return IIf(dtDate.Year > 1900, dtDate.ToShortDateString(), "")
    End Function
End Class
