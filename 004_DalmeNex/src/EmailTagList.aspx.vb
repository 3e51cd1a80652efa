' Lists, searches, sorts, pages and exports email tag records, and lets a logged-in user add, edit
' or change the status of one. Page_Load checks the session and sets header controls on every
' request, but binds the grid and fills the status and recipient-type lists only on first load.
' Selecting a grid row loads that record into the form and stores its id in ViewState("IDExpr");
' GetValuse, update and delete read that id to tell editing from creating, and ClearValue removes
' it to return to add mode. Update and save build the record with GetValuse, delete changes its
' status, and each then calls SaveValues, ClearValue and rebinds the grid. The exports fetch the
' table again without the id column and write it straight to the response.
Imports TTS
Imports TTS.Utilities.Validator

Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Text.RegularExpressions
Imports System.Security.AccessControl
Imports System.Text

Public Class EmailTag
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load by the preferences stored for the employee's account; its PageSize
    ''' sets the grid's page size on first load, and GeneralPreferencess is the loader used for
    ''' that.
    ''' </summary>
    Dim GeneralPreferences As GeneralPreferences = New GeneralPreferences
    Dim GeneralPreferencess As GeneralPreferencess = New GeneralPreferencess

    ''' <summary>
    ''' Holds the record being edited for the current request only, because a new page instance is
    ''' built on each postback; update reloads it from the id kept in ViewState before changing it.
    ''' </summary>
    Dim objEmailTag As New TTS.EmailTag
    Dim objEmailTags As New TTS.EmailTags
    ''' <summary>
    ''' Passed to GetStatus when the status radio list is filled; nothing on this page changes it
    ''' from True.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True

    ''' <summary>
    ''' Reassigned each time the grid is bound or searched, so it holds only the latest fetch and is
    ''' not carried between requests.
    ''' </summary>
    Dim dt As DataTable = New DataTable
    'Search Field Name
    'For Grid 
    Dim strField() As String = {"tblEmailTag.EmailTagId", "tblEmailTag.Name", "tblRecipientType.Name  as RecipientTypeName", "tblEmailTag.TableName",
                                                                            "tblEmailTag.FieldName", "tblStatus.Name as StatusName"}
    'For Excel ,Pdf,Word
    Dim strFieldWithoutId() As String = {"tblEmailTag.Name", "tblRecipientType.Name  as RecipientTypeName", "tblEmailTag.TableName", "tblEmailTag.FieldName",
                                         "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The joins supply the RecipientTypeName and StatusName aliases used by both field lists,
    ''' which the search filter and the exports read; LEFT OUTER keeps tags with no matching
    ''' recipient type or status, leaving those names empty.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblRecipientType on tblEmailTag.RecipientTypeId = tblRecipientType.RecipientTypeId",
                               " LEFT OUTER JOIN tblStatus on tblEmailTag.StatusId = tblStatus.StatusId"}
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session object means no logged-in user, so the request is sent to the login
        ' page before any data is touched.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on postbacks too, so header text and file privileges are set on every request, not
        ' only on first load.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Preferences are fetched on every request, but the page size below is applied only on the
        ' first load.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim NaviCon As NavigationTag
            Dim MenuTag As MenuTag

            NaviCon = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With NaviCon
                .AddLink("Email Tag", "EmailTag.aspx")
            End With

            MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            With MenuTag
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Email Setup"
                .strMenuSub = "Email Tag"
            End With

            ' First-load setup: the grid is bound unsorted and the status and recipient-type lists
            ' are filled once for the form.
            DataGrid()
            FillStatusRadioList()
            RecipientTypeDropDown()
        End If
    End Sub

    Private Sub LoadTag()
        Dim StartTag As StartTags
        Dim HeaderTag As HeaderTag
        Dim FormTagA As FormTagA
        Dim FormTagC As FormTagC

        StartTag = CType(Page.FindControl("tagStartTags"), StartTags)
        StartTag.SetFilePrivileges()

        HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        With HeaderTag
            .strHeader = "Email Tags"
        End With

        FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        With FormTagA
            .strHeader = "Email Tag"
        End With

        FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        With FormTagC
            .strHeader = "Email Tags"
        End With
    End Sub

    ''' <summary>
    ''' Fills the status radio list and selects its first entry; on a fetch error the exception is
    ''' put in the session and the user is sent to the error page.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim ar As New ArrayList
        Try
            ar = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        radStatus.DataSource = ar
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the radio item whose value matches the given status id; if none matches, the current
    ''' selection is left as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim iNextIndex As Integer = 0

        For iNextIndex = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(iNextIndex).Value Then
                radStatus.SelectedIndex = iNextIndex
                Exit For
            End If
        Next
    End Sub

    Private Sub RecipientTypeDropDown()
        Dim ar As New ArrayList
        Dim objRecipientType As New TTS.RecipientType
        Dim objRecipientTypes As New TTS.RecipientTypes
        Try
            ar = objRecipientTypes.GetRecipientTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddRecipientType.DataSource = ar
        ddRecipientType.DataValueField = "RecipientTypeId"
        ddRecipientType.DataTextField = "Name"
        ddRecipientType.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the loaded record's recipient type in the dropdown by comparing the Guid's string
    ''' form with each item value; with no match the selection is unchanged.
    ''' </summary>
    Private Sub SetRecipientTypeDropdown()
        Dim iNextIndex As Integer

        ' Nothing is selected when no record with an id is loaded, such as in add mode.
        If objEmailTag.EmailTagId = Nothing Then Exit Sub

        For iNextIndex = 0 To ddRecipientType.Items.Count - 1
            If objEmailTag.RecipientTypeId.ToString() = ddRecipientType.Items(iNextIndex).Value Then
                ddRecipientType.SelectedIndex = iNextIndex
                ddRecipientType.DataBind()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Binds the full, unfiltered list straight from the table, so any sort saved in ViewState is
    ''' not applied here; the no-record label shows when zero rows come back.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objEmailTags.GetEmailTagDataTable(True, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()

        If (dt.Rows.Count <= 0) Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Email Tag found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinding through BindGrid keeps the saved sort, and the search box is cleared, so a new
    ''' page shows the unfiltered list even if a search was active.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The row's data key is the record id: it fills the form through SetValue and is kept in
    ''' ViewState so update and delete know which record to act on.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips the direction, and a new column starts ascending; for
    ''' example Name gives "Name ASC", Name again gives "Name DESC", then TableName gives "TableName
    ''' ASC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If (ViewState("sortExpr") = e.SortExpression) Then
            If Not ViewState("sortExprType") Is Nothing Then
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

    ' grid sorting and paging
    Private Function BindGrid() As DataView
        ' Builds a view of a fresh fetch with the saved sort; the direction strings start with a
        ' space so the concatenation reads as "Name DESC", and without a saved column the table's
        ' default view is returned unsorted.
        Dim dv As New DataView
        Try
            dt = objEmailTags.GetEmailTagDataTable(True, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not (ViewState("sortExpr") Is Nothing) Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv
    End Function

    'Search Function
    Private Function BindGrid(ByVal strSearch As String) As DataView
        ' Search version: fetches the full table and filters it in memory over five columns,
        ' without the saved sort.
        Dim dv As New DataView
        Try
            dt = objEmailTags.GetEmailTagDataTable(True, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        Dim strSearchDigit As String = strSearch
        Dim regexObj As New Regex("[^0-9]")
        strSearchDigit = regexObj.Replace(strSearchDigit, "")
        Dim iSearchDigit As Integer
        Integer.TryParse(strSearchDigit, iSearchDigit)

        ' Single quotes are doubled so the text cannot close the filter's string literal, for
        ' example O'Neil becomes O''Neil.
        Dim strFilter As String = strSearch.Replace("'", "''")
        ' Brackets, asterisks and percent signs are wrapped in brackets so the LIKE filter matches
        ' them literally; "50%" becomes "50[%]", giving Name LIKE '%50[%]%'.
        strFilter = Regex.Replace(strFilter, "[\[\]\*%]", "[$0]")

        ' The column names here must match the aliases produced by strField, or the filter fails
        ' at run time.
        dv.RowFilter = "Name LIKE '%" & strFilter & "%' Or " &
                       "TableName LIKE '%" & strFilter & "%' Or " &
                       "FieldName LIKE '%" & strFilter & "%' Or " &
                       "RecipientTypeName LIKE '%" & strFilter & "%' Or " &
                       "StatusName LIKE '%" & strFilter & "%'"

        Return dv
    End Function

    ''' <summary>
    ''' Puts the form back into add mode: fields emptied, save buttons shown, update and delete
    ''' hidden, and the ViewState id cleared so GetValuse takes the create branch.
    ''' </summary>
    Private Sub ClearValue()
        txtName.Text = ""
        ddRecipientType.SelectedIndex = -1
        txtTableName.Text = ""
        txtFieldName.Text = ""
        ' Selects the second status entry, while FillStatusRadioList selects the first on first
        ' load.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads the record by id and switches the form to edit mode by swapping the visible buttons.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objEmailTag = objEmailTags.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtName.Text = objEmailTag.Name.ToString
        SetRecipientTypeDropdown()
        txtTableName.Text = objEmailTag.TableName.ToString
        txtFieldName.Text = objEmailTag.FieldName.ToString
        SetValuesStatus(objEmailTag.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The name is JavaScript-encoded so quotes or other special characters in it do not break
        ' the confirm string in the delete button's script.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete EmailTag named " & HttpUtility.JavaScriptStringEncode(objEmailTag.Name) & " ?')"
    End Sub

    ''' <summary>
    ''' An empty search box shows the full list with the saved sort; either way the form is reset
    ''' afterwards.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Needs a selected record; reloading it from the store before GetValuse means fields not on
    ''' the form keep their stored values when saved.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") Is Nothing Then
            Exit Sub
        End If
        ' get
        Try
            objEmailTag = objEmailTags.GetById(ViewState("IDExpr").ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' change
        GetValuse(bEdit:=True)
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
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
    ''' The row is not removed here: SetStatusGUID returns the record with its status set to a fixed
    ''' status id, and that object is then saved.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") Is Nothing Then
            Exit Sub
        End If
        ' get
        Try
            objEmailTag = objEmailTags.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' save
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Save is visible only in add mode, so the ViewState id is empty and GetValuse fills a new
    ''' record before it is saved and the panel is closed.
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
    ''' Same as save but leaves the entry panel open so another tag can be added straight away.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies form values into objEmailTag; with an id in ViewState it fills edit fields, otherwise
    ''' creation fields, and both paths set the account and form fields last.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objEmailTag.EmailTagId = New Guid(ViewState("IDExpr").ToString)

            ' On a status change, objEmailTag is replaced by the object SetStatusGUID returns, so
            ' the modification stamp and form fields below are written onto that returned object.
            If objEmailTag.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objEmailTag = objEmailTags.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            ' Server time is converted into the employee's time zone; a zone id that the system
            ' does not recognise makes FindSystemTimeZoneById throw.
            objEmailTag.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmailTag.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objEmailTag.StatusId = New Guid(radStatus.SelectedItem.Value)
            objEmailTag.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmailTag.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objEmailTag.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objEmailTag.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objEmailTag.Name = txtName.Text.ToString
        objEmailTag.RecipientTypeId = DropDownValue(ddRecipientType)
        objEmailTag.TableName = txtTableName.Text.ToString
        objEmailTag.FieldName = txtFieldName.Text.ToString
    End Sub

    Private Sub SaveValues()
        Try
            objEmailTags.Save(objEmailTag, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected item's value as a Guid, or Guid.Empty when the list has no items.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim strGuid As Guid
        If dd.Items.Count > 0 Then
            strGuid = New Guid(dd.SelectedItem.Value)
        End If
        Return strGuid
    End Function

    ''' <summary>
    ''' Sends an HTML table rendered from a throwaway DataGrid under a Word content type and a .doc
    ''' file name; the field list leaves out the id column.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim objContext As HttpContext = HttpContext.Current
        Dim objResponse As HttpResponse = objContext.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-word "
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using stringWrite As New System.IO.StringWriter()
            Using htmlWrite As New HtmlTextWriter(stringWrite)

                Dim dgExport As New System.Web.UI.WebControls.DataGrid
                Try
                    dgExport.DataSource = objEmailTags.GetEmailTagDataTable(True, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dgExport.DataBind()

                dgExport.RenderControl(htmlWrite)
                objResponse.Write(stringWrite.ToString())
                ' Ending the response stops normal page rendering from appending the page markup
                ' to the downloaded file.
                objResponse.End()
            End Using
        End Using
    End Sub
    'Excel  Export
    Private Sub btnExcel_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        ' Same HTML table as the Word export, sent under an Excel content type and an .xls file
        ' name.
        Dim objContext As HttpContext = HttpContext.Current
        Dim objResponse As HttpResponse = objContext.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/vnd.ms-excel"
        objResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using stringWrite As New System.IO.StringWriter()
            Using htmlWrite As New HtmlTextWriter(stringWrite)

                Dim dgExport As New System.Web.UI.WebControls.DataGrid
                Try
                    dgExport.DataSource = objEmailTags.GetEmailTagDataTable(True, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", strFieldWithoutId, strJoin)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dgExport.DataBind()
                dgExport.RenderControl(htmlWrite)

                objResponse.Write(stringWrite.ToString())
                objResponse.End()
            End Using
        End Using
    End Sub
    'PDF Export
    Private Sub btnPDF_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        ' Renders the grid to HTML, then iTextSharp's HTMLWorker parses that HTML into an A4 PDF
        ' with 10-point left, right and top margins and no bottom margin.
        Dim objContext As HttpContext = HttpContext.Current
        Dim objResponse As HttpResponse = objContext.Response

        objResponse.Clear()
        objResponse.Charset = ""
        objResponse.ContentType = "application/pdf"
        objResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using stringWrite As New System.IO.StringWriter()
            Using htmlWrite As New HtmlTextWriter(stringWrite)

                Dim dgExport As New System.Web.UI.WebControls.DataGrid
                Try
                    dgExport.DataSource = objEmailTags.GetEmailTagDataTable(True, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    objResponse.Redirect("ErrorPage.aspx")
                End Try
                dgExport.DataBind()
                dgExport.RenderControl(htmlWrite)

                Dim stringRead As StringReader = New StringReader(stringWrite.ToString())
                Dim Doc As Document = New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlWorkers As iTextSharp.text.html.simpleparser.HTMLWorker = New iTextSharp.text.html.simpleparser.HTMLWorker(Doc)
                ' The writer must be attached to the document before Open so the parsed content
                ' streams directly into the response.
                PdfWriter.GetInstance(Doc, objResponse.OutputStream)
                Doc.Open()
                htmlWorkers.Parse(stringRead)
                ' Closing the document finishes the PDF in the output stream before the response
                ' is ended.
                Doc.Close()
                objResponse.End()
            End Using
        End Using
    End Sub
    'CSV Export
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        ' Writes a CSV built by hand; the local dt hides the page-level field of the same name.
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt As DataTable = New DataTable
        Try
            dt = objEmailTags.GetEmailTagDataTable(True, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim sb As StringBuilder = New StringBuilder

        ' The header row holds unquoted column names, each followed by a comma, so every line ends
        ' with a trailing comma.
        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        ' Each value is quoted with inner quotes doubled, so Say "hi" is written as "Say ""hi""",
        ' and each row ends with CR LF.
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append("""" & dt.Rows(i)(k).ToString.Replace("""", """""") & """" + ",")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.End()
    End Sub
End Class
