' Manages billing types for the signed-in employee's account on one Web Forms page: a grid lists
' them, a panel edits one, and image buttons export the whole list as Word, Excel, PDF or CSV.
' Every request first requires a session object, configures the header controls and reloads the
' account's preferences, while the grid and both selection lists are bound only on the first
' request. Selecting a row loads the record into the form and keeps its id in ViewState("IDExpr"),
' which update and delete read on later postbacks and ClearValue resets. Sort column and direction
' also live in ViewState and are applied by BindGrid(), while the search overload filters without
' them. Edits are copied into the page-level objBillingType by GetValuse and persisted by
' SaveValues, after which the grid is rebound.
Option Explicit On

Imports System.Data
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Reporting.WebForms
Imports TTS
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Partial Public Class BillingType
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced on every request by the lookup in Page_Load, so the instance created here only
    ''' serves until that assignment.
    ''' </summary>
    Private GeneralPreferences As New GeneralPreferences
    Private GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' The record being saved; a new page instance is built on each request, so the selected
    ''' record's identity survives postbacks only through ViewState("IDExpr").
    ''' </summary>
    Private objBillingType As New TTS.BillingType
    Private objBillingTypes As New TTS.BillingTypes
    ''' <summary>
    ''' Passed to TTS.Utilities.GetStatus when the status radio list is filled.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True 'For Setting Status bit
    Dim dt As New DataTable
    ''' <summary>
    ''' Includes the BillingTypeId column, which the grid's data keys read when a row is selected;
    ''' the aliases BillingCategoryName and StatusName are the column names the search row filter
    ''' matches on.
    ''' </summary>
    Dim strField() As String = {"tblBillingType.BillingTypeId", "tblBillingType.Name", "tblBillingCategory.Name as BillingCategoryName", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns without the id, used by every export so the files carry only readable fields.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblBillingType.Name", "tblBillingCategory.Name as BillingCategoryName", "tblStatus.Name as StatusName"}
    Dim strJoin() As String = {" LEFT OUTER JOIN tblBillingCategory on tblBillingType.BillingCategoryId = tblBillingCategory.BillingCategoryId", " LEFT OUTER JOIN tblStatus on tblBillingType.StatusId = tblStatus.StatusId"}

#Region "PageLoad"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without the session object the request is sent to the login page, and Response.End stops
        ' the rest of the page from running.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on postbacks too, because the header and form controls are configured on each
        ' request rather than restored.
        LoadTag()

        'We have to be call setupResponsiveTables() after each AsyncPostBack, so here we register the call
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' The session employee is read late-bound; its AccountId scopes both the preferences and
        ' every data query on this page.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())

        ' Initial request only; on postbacks the grid, radio list and dropdown keep their items
        ' through ViewState, so rebinding here would discard the user's selections before the
        ' event handlers run.
        If (Not Page.IsPostBack) Then
            Grd.PageSize() = GeneralPreferences.PageSize().Size

            'Set Title / SubTitle
            Dim tagNavigation As UserControl = CType(Page.FindControl("tagNavigation"), UserControl)
            With CType(tagNavigation, NavigationTag)
                .AddLink("Billing Type", "BillingType.aspx")
            End With

            'Set SubTitle 
            Dim tagMenu As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            With CType(tagMenu, MenuTag)
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Billing Setup"
                .strMenuSub = "Billing Type"
            End With

            DataGrid()
            FillStatusRadioList() 'Active-Deactive 
            BillingCategoryDropDown()
        End If


    End Sub
#End Region

#Region "LoadTagPage"

    Private Sub LoadTag()
        Dim tagStartTags As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        With CType(tagStartTags, StartTags)
            .SetFilePrivileges()
        End With

        'Set Title 
        Dim tagHeader As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        With CType(tagHeader, HeaderTag)
            .strHeader = "Billing Types"
        End With

        'Set Header 
        Dim tagFormA As UserControl = CType(Page.FindControl("tagFormA"), UserControl)
        With CType(tagFormA, FormTagA)
            .strHeader = "Billing Type"
        End With

        'Set Header 
        Dim tagFormC As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
        With CType(tagFormC, FormTagC)
            .strHeader = "Billing Types"
        End With
    End Sub

#End Region

#Region "Status"

    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList
        Try
            ' Any failure stores the exception in session and redirects to the error page, the
            ' same pattern used by every data call on this page.
            arrStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        'DropDown
        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Preselects the first status for a new entry; ClearValue later selects index 1 instead.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim iCount As Integer = 0
        ' Linear match on the item value; if no item matches, the current selection stays
        ' unchanged.
        For iCount = 0 To (radStatus.Items.Count - 1) 'Filter List
            If (strStatusId = radStatus.Items(iCount).Value) Then
                radStatus.SelectedIndex = iCount
                Exit For
            End If
        Next
    End Sub

#End Region

#Region "Status"

    Private Sub BillingCategoryDropDown()
        Dim objBillingCategory As New BillingCategory
        Dim objBillingCategorys As New BillingCategorys

        Dim arrBillingCategorys As New ArrayList
        Try
            arrBillingCategorys = objBillingCategorys.GetBillingCategorys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        'DropDown
        ddBillingCategory.DataSource = arrBillingCategorys
        ddBillingCategory.DataValueField = "BillingCategoryId"
        ddBillingCategory.DataTextField = "Name"
        ddBillingCategory.DataBind()
    End Sub

    Private Sub SetBillingCategoryDropdown()
        ' Only aligns the dropdown when objBillingType holds a loaded record, as set by SetValue
        ' just before the call.
        If (objBillingType.BillingTypeId <> Nothing) Then
            Dim iCount As Integer = 0
            For iCount = 0 To (ddBillingCategory.Items.Count - 1)
                If (objBillingType.BillingCategoryId.ToString = ddBillingCategory.Items(iCount).Value) Then
                    ddBillingCategory.SelectedIndex = iCount
                    ddBillingCategory.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

#Region "Grid"

    Private Sub DataGrid()
        Try
            ' Fills the field dt with the account's billing types using strField and strJoin; the
            ' many empty strings and 1/1/1900 dates are passed as the method's other arguments.
            dt = objBillingTypes.GetBillingTypeDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Binds the table's default view directly, so a rebind after save, update or delete drops
        ' any sort kept in ViewState until the user sorts or pages again.
        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result shows the message label instead of leaving a bare grid.
        If (dt.Rows.Count <= 0) Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Billing Type found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        ' Rebinds through BindGrid(), which keeps the stored sort but not a search filter, so the
        ' search box is cleared to match what is shown.
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The data key of the clicked row is the record id; loading it fills the form and switches
        ' the buttons to update and delete.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ' Later postbacks from imgupdate and imgDelete find the record through this key;
        ' ClearValue removes it.
        Me.ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column again flips the direction, for example Name then Name gives "
        ' ASC" then " DESC"; a different column always starts at " ASC". The leading space lets
        ' the value be appended straight onto the column name.
        If (Me.ViewState("sortExpr") = e.SortExpression) Then
            If (Not Me.ViewState("sortExprType") Is Nothing) Then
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

        ' Sorting rebinds the full, unfiltered list and clears the search box, and ClearValue
        ' resets the edit form.
        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""
    End Sub

    'To Bind the grid from search key 
    Private Function BindGrid() As DataView
        Dim DV As New DataView
        Try
            dt = objBillingTypes.GetBillingTypeDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        'To Sort the grid
        If (Not Me.ViewState("sortExpr") Is Nothing) Then
            DV = New DataView
            DV.Table = dt
            DV.Sort = Me.ViewState("sortExpr") & Me.ViewState("sortExprType")
        Else
            DV = dt.DefaultView
        End If
        Return DV
    End Function

    ''To Bind the grid from search key 
    Private Function BindGrid(strSearch As String) As DataView
        Dim DV As New DataView
        Try
            ' Queries the whole list again and then filters it in memory through the DataView
            ' instead of in the query.
            dt = objBillingTypes.GetBillingTypeDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        DV = New DataView
        DV.Table = dt
        ' Search results are not sorted by the stored sort expression.
        DV.Sort = String.Empty

        ' The digits-only value and iSearchNumeric are computed here, but the row filter below
        ' does not use them.
        Dim strOnlyNumerical As String
        strOnlyNumerical = strSearch
        Dim objRegex As Regex = New System.Text.RegularExpressions.Regex("[^0-9]")
        strOnlyNumerical = objRegex.Replace(strOnlyNumerical, "")
        Dim iSearchNumeric As Integer
        Integer.TryParse(strOnlyNumerical, iSearchNumeric)

        Dim strLikeSearch As String = EscapeLikeValue(strSearch)
        ' Matches the text anywhere in the name, status or category columns, for example searching
        ' "card" keeps any row whose category name contains "card".
        DV.RowFilter = "Name LIKE '%" & strLikeSearch & "%' Or StatusName LIKE '%" & strLikeSearch & "%' Or BillingCategoryName Like'%" & strLikeSearch & "%'"

        Return DV
    End Function

    'Escapes a value for use inside a LIKE pattern of a row filter
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        ' Wraps *, %, [ and ] in brackets so the row filter treats them literally and doubles
        ' single quotes so they cannot end the string literal; "50%" becomes "50[%]" and "O'Neil"
        ' becomes "O''Neil".
        Dim sbEscaped As New StringBuilder
        For Each ch As Char In strValue
            Select Case ch
                Case "*"c, "%"c, "["c, "]"c
                    sbEscaped.Append("[").Append(ch).Append("]")
                Case "'"c
                    sbEscaped.Append("''")
                Case Else
                    sbEscaped.Append(ch)
            End Select
        Next
        Return sbEscaped.ToString()
    End Function

#End Region

#Region "Clear / SetValue"

    ''' <summary>
    ''' Resets the form to add mode: no selection, no stored id, and only the save buttons visible.
    ''' </summary>
    Private Sub ClearValue()

        txtName.Text = ""
        ddBillingCategory.SelectedIndex = -1
        ' Selects the second status option, unlike the initial bind which selects the first.
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        ' Removing the stored id makes the next GetValuse treat the form as a new record.
        Me.ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    Private Sub SetValue(ByVal strID As String)

        Try
            ' Loads the full record so the dropdown and radio list can be matched to its stored
            ' ids.
            objBillingType = objBillingTypes.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtName.Text = objBillingType.Name.ToString
        SetBillingCategoryDropdown()
        SetValuesStatus(objBillingType.StatusId.ToString()) 'Active-Deactive

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The name is JavaScript-encoded so quotes in it cannot break the confirm script, for
        ' example O'Neil is emitted as O\'Neil.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete BillingType named " & HttpUtility.JavaScriptStringEncode(objBillingType.Name) & " ?')"
    End Sub

#End Region

#Region "Search"

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty search box falls back to the full list with the stored sort.
        If (strSearch.Length > 0) Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ' Any record being edited is dropped because the grid rows have been replaced.
        ClearValue()

    End Sub

#End Region

#Region "Buttions"

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If (Me.ViewState("IDExpr") Is Nothing = False) Then
            'To Update the BillingType object
            Try
                ' Reloads the stored record first so fields not on the form keep their saved
                ' values when GetValuse overwrites only name, category, status and audit fields.
                objBillingType = objBillingTypes.GetById(Me.ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            GetValuse(True)
            SaveValues()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            ' After saving, the form is reset and hidden and the grid rebinds from the database so
            ' the edit appears.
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

    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If (Me.ViewState("IDExpr") Is Nothing = False) Then
            Try
                ' The status change returns a record object, which SaveValues then persists.
                objBillingType = objBillingTypes.SetStatusGUID(Me.ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439") 'Mark Delete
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

    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse() 'New
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    'Save Information 
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        ' Unlike imgSave, the edit panel stays open after saving so another record can be entered
        ' straight away.
        GetValuse() 'New
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub
#End Region

#Region "Save / Update / Delete"

    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        ' A stored id means update mode; otherwise the record is new and gets its creation and
        ' status fields.
        If Me.ViewState("IDExpr") Is Nothing = False Then 'Update
            objBillingType.BillingTypeId = New Guid(Me.ViewState("IDExpr").ToString)

            ' A changed status goes through SetStatusGUID, which replaces objBillingType with the
            ' record it returns; the assignments after this run on that replacement, so this step
            ' has to come before them.
            If (objBillingType.StatusId <> New Guid(radStatus.SelectedItem.Value)) Then 'Status
                objBillingType = objBillingTypes.SetStatusGUID(Me.ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            ' Now is the server's local time converted into the time zone named in the employee's
            ' settings; the creation date and status change date below use the same conversion.
            objBillingType.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objBillingType.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else 'New
            objBillingType.StatusId = New Guid(radStatus.SelectedItem.Value)
            objBillingType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objBillingType.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objBillingType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        ' Name, category and account are copied in both modes, so every save writes the current
        ' form values.
        objBillingType.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objBillingType.Name = txtName.Text.ToString
        objBillingType.BillingCategoryId = DropDownValue(ddBillingCategory)
    End Sub

    Private Sub SaveValues()
        Try
            ' Only TSException is caught and redirected; any other exception raised by Save is not
            ' handled here.
            objBillingTypes.Save(objBillingType, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Function DropDownValue(ByRef dd As System.Web.UI.WebControls.DropDownList) As System.Guid
        ' With an empty dropdown the function ends without a Return statement.
        If (dd.Items.Count > 0) Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

#End Region

#Region "Exporting"
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        ' Takes the response from the current HttpContext; the rendered grid HTML is written under
        ' a .doc name and content type, and Word opens it as a document.
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dtGrid As New DataGrid
                Try
                    dtGrid.DataSource = objBillingTypes.GetBillingTypeDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dtGrid.DataBind()
                dtGrid.RenderControl(hw)

                Response.Write(sw.ToString())

                ' Ends the response so no page markup follows the exported content.
                Response.End()
            End Using
        End Using

    End Sub

    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click

        ' Same HTML table export as the Word button, sent with an Excel content type and an .xls
        ' file name.
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dtGrid As New DataGrid
                Try
                    dtGrid.DataSource = objBillingTypes.GetBillingTypeDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dtGrid.DataBind()
                dtGrid.RenderControl(hw)

                Response.Write(sw.ToString())

                Response.End()
            End Using
        End Using

    End Sub

    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim dtGrid As New DataGrid
                Try
                    dtGrid.DataSource = objBillingTypes.GetBillingTypeDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                dtGrid.DataBind()
                dtGrid.RenderControl(hw)

                ' The grid is first rendered to HTML, then HTMLWorker parses that HTML into an A4
                ' document with 10-point left, right and top margins and no bottom margin.
                Dim sr As New StringReader(sw.ToString())

                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The PdfWriter streams the document straight into the response body, so it has to
                ' be attached before Open and the document closed before Flush.
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)

                pdfDoc.Open()

                htmlparser.Parse(sr)
                pdfDoc.Close()

                Response.Flush()
                Response.End()
            End Using
        End Using
    End Sub

    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        ' A local table shadows the page field dt, so the grid's data is not replaced by the
        ' export.
        Dim dt As New DataTable
        Dim sb As New StringBuilder

        Try
            dt = objBillingTypes.GetBillingTypeDataTable(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim i As Integer
        ' Header cells are column names, each followed by a comma, so every line ends with a
        ' trailing comma, for example "Name,BillingCategoryName,StatusName,".
        For i = 0 To (dt.Columns.Count - 1)
            sb.Append(dt.Columns(i).ColumnName + ",")
        Next

        '' Append new line character.
        sb.Append(vbCr & vbLf)


        '' Loop through rows.
        Dim j As Integer
        ' Each cell goes through CsvValue and rows end with CR LF, matching the header line.
        For i = 0 To (dt.Rows.Count - 1)
            '' Loop through columns. 
            For j = 0 To (dt.Columns.Count - 1)
                '' Append data with comma.
                sb.Append(CsvValue(dt.Rows(i)(j).ToString()) & ",")
            Next

            sb.Append(vbCr & vbLf)
        Next

        '' Export CSV.
        Response.Output.Write(sb.ToString())
        ' Flushing and ending the response sends the CSV text as the whole download without page
        ' markup.
        Response.Flush()
        Response.End()
    End Sub

    'Quotes a value for a CSV cell when it holds a comma, quote or line break
    Private Function CsvValue(ByVal strValue As String) As String
        ' Values holding a comma, quote, CR or LF are wrapped in quotes with inner quotes doubled,
        ' for example a,b becomes "a,b" and say "hi" becomes "say ""hi"""; other values pass
        ' through unchanged.
        If (strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0) Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

#End Region

End Class
