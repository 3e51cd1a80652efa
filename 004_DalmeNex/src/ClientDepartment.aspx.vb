Imports TTS
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Partial Public Class ClientDepartment
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced on every request in Page_Load with the preferences stored for the signed-in
    ''' employee's account, so this initial instance only matters until then.
    ''' </summary>
    Dim GeneralPreferences As TTS.GeneralPreferences = New TTS.GeneralPreferences
    Dim GeneralPreferencess As GeneralPreferencess = New GeneralPreferencess
    ''' <summary>
    ''' Working record for the form: SetValue, imgupdate_Click, imgDelete_Click and GetValuse fill
    ''' or replace it, and SaveValues persists whatever it holds at that moment.
    ''' </summary>
    Dim objClientDepartment As TTS.ClientDepartment = New TTS.ClientDepartment
    Dim objClientDepartments As ClientDepartments = New ClientDepartments
    ''' <summary>
    ''' Passed as the third argument to TTS.Utilities.GetStatus when the status radio list is
    ''' filled; nothing on this page changes it.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim objClient As TTS.Client = New TTS.Client
    Dim objClients As Clients = New Clients
    ''' <summary>
    ''' Read from the query string on every request. It scopes every department query, the
    ''' navigation link and the ClientId of saved records.
    ''' </summary>
    Dim strClientId As String = ""
    ''' <summary>
    ''' Overwritten by each grid query in DataGrid and both BindGrid overloads; the CSV export
    ''' declares its own local table instead.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Column list for the on-screen grid. The "StatusName" alias is the name that the search
    ''' filter and any sort expression must use.
    ''' </summary>
    Dim strField() As String = {"tblClientDepartment.ClientDepartmentId", _
                "tblClientDepartment.ID", _
                "tblClientDepartment.DepartmentCode", _
                "tblClientDepartment.DepartmentName", _
                "tblClientDepartment.Location", _
                "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns as strField but without ClientDepartmentId, so the Word, Excel, PDF and CSV
    ''' exports leave the key column out.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblClientDepartment.ID", _
                "tblClientDepartment.DepartmentCode", _
                "tblClientDepartment.DepartmentName", _
                "tblClientDepartment.Location", _
                "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Left outer join, so departments with no matching status row are still listed, with an empty
    ''' StatusName.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblClientDepartment.StatusId = tblStatus.StatusId"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Redirect(url) ends the response, so none of the checks below run for a request without a
        ' session object type.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strClientId = Request.QueryString("ClientId")
        ' The client id is required, because every query and every new record on this page is tied
        ' to it.
        If String.IsNullOrEmpty(strClientId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        Try
            objClient = objClients.GetById(strClientId)
        Catch ex As System.Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Only clients that belong to the signed-in employee's account can be viewed; Response.End
        ' stops the rest of the page for any other client.
        If objClient.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Runs after the client is loaded because the header and form titles are built from
        ' objClient.ClientName.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        Me.GeneralPreferences = Me.GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        If Not Page.IsPostBack Then
            ' Page size, navigation links, menu, grid and status list are set up only on the first
            ' load; postbacks rebind the grid through the event handlers instead.
            Me.Grd.PageSize = Me.GeneralPreferences.PageSize.Size
            Dim tag As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
            With CType(tag, NavigationTag)
                .AddLink("Client", "Client.aspx")
                .AddLink("ClientDepartment", "ClientDepartment.aspx?ClientId=" & strClientId)
            End With
            Dim taghdr As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            With CType(taghdr, MenuTag)
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Clients"
            End With
            DataGrid()
            FillStatusRadioList()
        End If
        LabID.Visible = False
    End Sub

    ''' <summary>
    ''' Sets file privileges through the StartTags control and puts the client's name into the page
    ''' header and both form headers.
    ''' </summary>
    Private Sub LoadTag()
        Dim tag As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        Dim tagstart As StartTags = CType(tag, StartTags)
        tagstart.SetFilePrivileges()

        Dim taghdr As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        With CType(taghdr, HeaderTag)
            .strHeader = objClient.ClientName & " - Client Departments"
        End With

        Dim tagFormA As UserControl = CType(Page.FindControl("tagFormA"), UserControl)
        With CType(tagFormA, FormTagA)
            .strHeader = objClient.ClientName & " - Client Department"
        End With
        Dim tagFormC As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
        With CType(tagFormC, FormTagC)
            .strHeader = objClient.ClientName & " - Client Departments"
        End With
    End Sub

    ''' <summary>
    ''' Suggests the next number for a new department: IDCheck's result for the account plus one,
    ''' e.g. 41 gives "42". The value only goes into txtID, so the user may change it before
    ''' GetValuse reads it back.
    ''' </summary>
    Private Sub AutoGenerateID()
        Dim intID As Integer = objClientDepartments.IDCheck(Session("ses_objEmployee").AccountId.ToString)
        Dim strIntID As String
        intID = intID + 1
        strIntID = intID.ToString
        txtID.Text = strIntID
    End Sub

    ''' <summary>
    ''' Binds the status choices with StatusId as the value and Name as the text. A lookup failure
    ''' goes to the error page.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim StatusA As ArrayList
        Dim objStatus As TTS.Status = New TTS.Status

        StatusA = New ArrayList
        Try
            StatusA = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As System.Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Me.radStatus.DataSource = StatusA
        Me.radStatus.DataValueField = "StatusId"
        Me.radStatus.DataTextField = "Name"
        Me.radStatus.SelectedIndex = 0
        Me.radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the radio item whose value exactly equals the given id (case-sensitive string
    ''' compare). If nothing matches, the current selection is left unchanged.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To Me.radStatus.Items.Count - 1 Step 1
            If strStatusId = Me.radStatus.Items(i).Value Then
                Me.radStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads all departments of this client for the account, unsorted and unfiltered. It is used
    ''' after saves and deletes, and it shows the "No Client Department found" label when the query
    ''' returns zero rows.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objClientDepartments.GetClientDepartmentDataTable(True, "", 0, "", "", "", strClientId, "", _
                New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), _
                          "", New DateTime(1900, 1, 1), "", Session("ses_objEmployee").AccountId.ToString, _
                          "", "", "", strField, strJoin)
        Catch ex As System.Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Me.Grd.DataSource = dt
        Me.Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            Me.lblNoRecordMessage.Visible = True
            Me.lblNoRecordMessage.Text = "<br/>(No Client Department found)"
        Else
            Me.lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinds through BindGrid(), so the saved sort is kept on the new page but any search filter
    ''' is dropped; the search box and form are reset to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Me.Grd.PageIndex = e.NewPageIndex
        Me.Grd.DataSource = Me.BindGrid
        Me.Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The grid's data key is stored in ViewState "IDExpr". That value is what switches GetValuse,
    ''' imgupdate_Click and imgDelete_Click into edit mode on later postbacks.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        Me.upAddIn.Visible = True
        Me.ViewState("IDExpr") = Me.Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Clicking the same column again flips the direction, and a new column starts ascending. E.g.
    ''' DepartmentName gives " ASC", clicking it again gives " DESC", then Location gives " ASC".
    ''' The leading space lets the value be appended directly to the column name.
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If (Me.ViewState("sortExpr") = e.SortExpression) Then
            If (Me.ViewState("sortExprType") Is Nothing = False) Then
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
        Me.Grd.DataSource = Me.BindGrid
        Me.Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Fresh query for the grid. If a sort column is saved in ViewState, the view is sorted as
    ''' column plus direction, e.g. "DepartmentName DESC"; otherwise the table's default view is
    ''' returned.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvData As New DataView
        Try
            dt = objClientDepartments.GetClientDepartmentDataTable(True, "", 0, "", "", "", strClientId, "", _
                New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), _
                          "", New DateTime(1900, 1, 1), "", Session("ses_objEmployee").AccountId.ToString, _
                          "", "", "", strField, strJoin)
        Catch ex As System.Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If (Me.ViewState("sortExpr") Is Nothing = False) Then
            dvData = New DataView
            dvData.Table = dt
            dvData.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            dvData = dt.DefaultView
        End If
        Return dvData
    End Function

    ''' <summary>
    ''' Search view over a fresh query. The saved sort is ignored, and a row matches if the text
    ''' appears in code, name, location or status, or if the digits in the text equal the row's ID.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvData As New DataView
        Try
            dt = objClientDepartments.GetClientDepartmentDataTable(True, "", 0, "", "", "", strClientId, "", _
                New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), _
                          "", New DateTime(1900, 1, 1), "", Session("ses_objEmployee").AccountId.ToString, _
                          "", "", "", strField, strJoin)
        Catch ex As System.Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dvData = New DataView
        dvData.Table = dt
        dvData.Sort = String.Empty
        Dim strtemp = strSearch
        ' Keeps only the digits for the ID test, e.g. "Dept-12a" gives "12" and "1a2" gives "12".
        ' Text with no digits leaves "", so TryParse fails, iID stays 0 and the clause becomes "ID
        ' in (0)".
        Dim re As New Regex("[^0-9]")
        strtemp = re.Replace(strtemp, "")
        Dim iID As Integer
        Int32.TryParse(strtemp, iID)
        ' Wraps [, ], * and % in brackets so DataView LIKE treats them literally, and doubles
        ' single quotes for the filter string literal. E.g. "50%" becomes "50[%]" and "O'Neil"
        ' becomes "O''Neil".
        Dim strFilter As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        dvData.RowFilter = "DepartmentCode LIKE '%" & strFilter & "%' Or " & _
                    "DepartmentName LIKE '%" & strFilter & "%' Or " & _
                    "Location LIKE '%" & strFilter & "%' Or " & _
                    " StatusName LIKE '%" & strFilter & "%' Or " & _
                    "ID in (" & iID & ")"
        Return dvData
    End Function

    ''' <summary>
    ''' Returns the form to add mode. Clearing "IDExpr" makes the next GetValuse treat the record as
    ''' new, and the second status item becomes the default selection.
    ''' </summary>
    Private Sub ClearValue()
        Me.txtID.Text = ""
        Me.txtDepartmentCode.Text = ""
        Me.txtDepartmentName.Text = ""
        Me.txtLocation.Text = ""
        Me.radStatus.SelectedIndex = 1
        Me.Grd.SelectedIndex = -1
        Me.ViewState.Item("IDExpr") = Nothing
        Me.imgSave.Visible = True
        Me.btnSaveMore.Visible = True
        Me.imgDelete.Visible = False
        Me.imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads one department into the form and switches to edit mode, with Save hidden and Update
    ''' and Delete shown.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objClientDepartment = objClientDepartments.GetById(strID)
        Catch ex As System.Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' An ID of 0 is shown as an empty box, which matches GetValuse turning an empty box back
        ' into 0.
        Me.txtID.Text = IIf(objClientDepartment.ID = 0, "", objClientDepartment.ID)
        Me.txtDepartmentCode.Text = objClientDepartment.DepartmentCode.ToString
        Me.txtDepartmentName.Text = objClientDepartment.DepartmentName.ToString
        Me.txtLocation.Text = objClientDepartment.Location.ToString
        SetValuesStatus(objClientDepartment.StatusId.ToString)
        Me.imgSave.Visible = False
        Me.btnSaveMore.Visible = False
        Me.imgDelete.Visible = True
        Me.imgupdate.Visible = True
        ' JavaScriptStringEncode keeps quotes or other special characters in the department name
        ' from breaking the confirm() string literal.
        imgDelete.Attributes("onclick") = "javascript:return " & _
                    "confirm('Delete ClientDepartment named " & _
                    HttpUtility.JavaScriptStringEncode(objClientDepartment.DepartmentName) & " ?')"
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch = txtSearch.Text.ToString
        ' An empty search box shows the full list with the saved sort instead of a filter.
        If strSearch.Length > 0 Then
            Me.Grd.DataSource = Me.BindGrid(strSearch)
        Else
            Me.Grd.DataSource = Me.BindGrid()
        End If
        Me.Grd.DataBind()
        ClearValue()
    End Sub
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Client.aspx")
    End Sub
    ''' <summary>
    ''' Re-reads the stored record first so GetValuse writes the form values onto the current data.
    ''' After saving, ClearValue drops "IDExpr" before the panel is hidden and the grid is reloaded.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Me.ViewState("IDExpr") Is Nothing = False Then
            Try
                objClientDepartment = objClientDepartments.GetById(Me.ViewState.Item("IDExpr").ToString)
            Catch ex As System.Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            GetValuse(True)
            SaveValues()
            ClearValue()
            Me.upAddIn.Visible = False
            DataGrid()
            Me.Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        Me.upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        AutoGenerateID()
        Me.upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Delete does not remove the row. SetStatusGUID returns the record with its status set to the
    ''' fixed GUID shown, and that record is then saved like any other.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Me.ViewState("IDExpr") Is Nothing = False Then
            Try
                objClientDepartment = objClientDepartments.SetStatusGUID(Me.ViewState.Item("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As System.Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            ClearValue()
            Me.upAddIn.Visible = False
            DataGrid()
            Me.Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs in add mode, since Save is visible only after ClearValue, so GetValuse fills the
    ''' creation fields for a new record.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ClearValue()
        Me.upAddIn.Visible = False
        DataGrid()
        Me.Grd.Focus()
    End Sub

    ''' <summary>
    ''' Like imgSave_Click but keeps the panel open and proposes the next ID, so several departments
    ''' can be entered in a row.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        AutoGenerateID()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form into objClientDepartment. With "IDExpr" set, it stamps modification data and
    ''' applies a changed status through SetStatusGUID; without it, it sets status, status-change
    ''' date and creator data for a new record.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If Me.ViewState("IDExpr") Is Nothing = False Then
            objClientDepartment.ClientDepartmentId = New Guid(Me.ViewState.Item("IDExpr").ToString)
            If objClientDepartment.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                ' When the status differs, objClientDepartment is replaced by the object
                ' SetStatusGUID returns, and every assignment below is applied to that returned
                ' object.
                objClientDepartment = objClientDepartments.SetStatusGUID(Me.ViewState.Item("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            ' Timestamps are the server's current local time converted into the employee's time
            ' zone, looked up by its system id from the session.
            objClientDepartment.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objClientDepartment.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objClientDepartment.StatusId = New Guid(radStatus.SelectedItem.Value)
            objClientDepartment.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objClientDepartment.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objClientDepartment.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objClientDepartment.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' An empty ID box is stored as 0; any other text is converted implicitly to the numeric
        ' ID.
        objClientDepartment.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objClientDepartment.DepartmentCode = txtDepartmentCode.Text.ToString
        objClientDepartment.DepartmentName = txtDepartmentName.Text.ToString
        objClientDepartment.Location = txtLocation.Text.ToString
        objClientDepartment.ClientId = New Guid(strClientId)
    End Sub

    ''' <summary>
    ''' Only TSException is sent to the error page here; other exception types are not caught in
    ''' this method.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objClientDepartments.Save(objClientDepartment, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Guid.Empty when the list has no items, because the function's return value is never
    ''' assigned in that case.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Renders the export columns as an HTML table through a throwaway DataGrid and sends that HTML
    ''' as a Word attachment. Response.End stops the page so no page markup follows the table.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objClientDepartments.GetClientDepartmentDataTable(True, "", 0, "", "", "", strClientId, "", _
                                       New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), _
                                        "", New DateTime(1900, 1, 1), "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As System.Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML-table export as the Word button, sent with the Excel content type and a .xls file
    ''' name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objClientDepartments.GetClientDepartmentDataTable(True, "", 0, "", "", "", strClientId, "", _
                                       New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), _
                                        "", New DateTime(1900, 1, 1), "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As System.Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)

                objResponse.Write(sw.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the same HTML table, then iTextSharp's HTMLWorker parses it into an A4 document with
    ''' 10-point left, right and top margins and no bottom margin.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim objResponse As HttpResponse = System.Web.HttpContext.Current.Response
        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                Try
                    dg.DataSource = objClientDepartments.GetClientDepartmentDataTable(True, "", 0, "", "", "", strClientId, "", _
                                        New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), _
                                            "", New DateTime(1900, 1, 1), "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As System.Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached to the response stream before Open; Close finishes
                ' the PDF in the stream, and only then does Response.End run.
                PdfWriter.GetInstance(pdfDoc, objResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes the export columns as CSV: one header line of column names, then one line per row,
    ''' with every field, including the last, followed by a comma.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' datatable for result of query
        Dim dt As New DataTable

        ' Stringbuilder for generating the csv string
        Dim sb As New StringBuilder()

        ' Load results into datatable

        Try
            dt = objClientDepartments.GetClientDepartmentDataTable(True, "", 0, "", "", "", strClientId, "", _
                                New DateTime(1900, 1, 1), New DateTime(1900, 1, 1), _
                                    "", New DateTime(1900, 1, 1), "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
        Catch ex As System.Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' loop through datatable and write to the stringbuilder
        ' adding the comma delimiter and line-endings.
        For i As Integer = 0 To dt.Columns.Count - 1
            ' Column names go through the same quoting as the values, so a header that contains a
            ' comma stays a single field.
            sb.Append(CsvField(dt.Columns(i).ColumnName) + ",")
        Next
        sb.Append(vbCrLf)

        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                sb.Append(CsvField(dt.Rows(i)(k).ToString) + ",")
            Next
            sb.Append(vbCrLf)
        Next

        ' write out the stringbuilder and end the response
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()

    End Sub

    ''' <summary>
    ''' Quotes a field only when it contains a comma, double quote, CR or LF, doubling any inner
    ''' quotes. E.g. a,b becomes "a,b", and He said "hi" becomes "He said ""hi""".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

End Class
