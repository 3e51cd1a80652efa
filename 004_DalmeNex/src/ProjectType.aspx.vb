' Lists, searches, sorts, adds, edits and status-changes project types for the signed-in
' employee's account, and exports the list to Word, Excel, PDF or CSV. The first request binds the
' grid and the status radio list. Selecting a row loads that record into the form through SetValue
' and stores its key in ViewState("IDExpr"), which later decides whether GetValuse builds an
' update or an insert. Save, update and delete handlers all run GetValuse (not delete), then
' SaveValues, ClearValue and a rebind, in that order. Sorting lives in ViewState("sortExpr") and
' ViewState("sortExprType"), while the fields below are rebuilt on every request.
Imports System.Text
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser
Imports TTS
Imports System.Text.RegularExpressions
Public Class ProjectType
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Recreated with each page instance, so Page_Load reloads the account's preferences on every
    ''' request, postbacks included.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objProjectType As New TTS.ProjectType
    Dim objProjectTypes As New TTS.ProjectTypes

    ''' <summary>
    ''' Passed unchanged as the third argument of Utilities.GetStatus when the status radio list is
    ''' filled.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True


    ''' <summary>
    ''' Holds whichever table was fetched last, because DataGrid and both BindGrid overloads
    ''' overwrite it.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Only this list selects ProjectTypeId, and the exports use strFieldWithoutId, so exported
    ''' files omit that column. The StatusName alias is the column name the search RowFilter uses.
    ''' </summary>
    Dim strField() As String = New String() {"tblProjectType.ProjectTypeId", "tblProjectType.ID", "tblProjectType.Name", "tblStatus.Name as StatusName"}
    Dim strFieldWithoutId() As String = New String() {"tblProjectType.ID", "tblProjectType.Name", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The outer join keeps project types whose StatusId has no tblStatus row, and StatusName is
    ''' then null.
    ''' </summary>
    Dim strJoin() As String = New String() {" LEFT OUTER JOIN tblStatus on tblProjectType.StatusId = tblStatus.StatusId"}

#Region "Load Tag"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Requests with no session object go to the login page before any control or session
        ' member is touched.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on postbacks too, so headers and file privileges are set on every request.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        ' Page size, navigation, menu, grid and radio list are set up on the first request only.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNav As UserControl = Page.FindControl("tagNavigation")
            With CType(tagNav, NavigationTag)
                .AddLink("Project Type", "ProjectType.aspx")
            End With
            Dim tagMenu As UserControl = Page.FindControl("tagMenu")
            With CType(tagMenu, MenuTag)
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Project / Task Setup"
                .strMenuSub = "Project Type"
            End With
            DataGrid()
            FillStatusRadioList()
        End If
        ' Hidden on every request, whatever earlier handlers set.
        LabID.Visible = False
    End Sub

    Private Sub LoadTag()
        ' Each control is found by ID and cast, and a control missing from the page would leave a
        ' Nothing reference whose property assignment throws.
        Dim tagStartTags As UserControl = Page.FindControl("tagStartTags")
        Dim tgS As StartTags = CType(tagStartTags, StartTags)
        tgS.SetFilePrivileges()

        Dim tagHeader As UserControl = Page.FindControl("tagHeader")
        Dim thead As HeaderTag = CType(tagHeader, HeaderTag)
        thead.strHeader = "Project Types"

        Dim tagFormA As UserControl = Page.FindControl("tagFormA")
        Dim tFormA As FormTagA = CType(tagFormA, FormTagA)
        tFormA.strHeader = "Project Type"

        Dim tagFormC As UserControl = Page.FindControl("tagFormC")
        Dim tFormC As FormTagC = CType(tagFormC, FormTagC)
        tFormC.strHeader = "Project Types"
    End Sub
#End Region

#Region " Radio list "
    ''' <summary>
    ''' Binds the status choices with StatusId as value and Name as text. On a fetch failure the
    ''' exception is stored in session and Response.Redirect ends the request, so the binding below
    ''' never runs with bad data.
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
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Selects the first item whose value equals the given status id. If nothing matches, the
    ''' current selection stays.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intStartIndex As Integer = 0
        Dim intCtr As Integer = 0
        Dim intEndIndex As Integer = radStatus.Items.Count - 1

        For intCtr = intStartIndex To intEndIndex
            If strStatusId = radStatus.Items(intCtr).Value Then
                radStatus.SelectedIndex = intCtr
                Exit For
            End If
        Next

    End Sub
#End Region

#Region " Bind data "
    ''' <summary>
    ''' Fetches the full list with no sort or search and binds it directly. A refresh after saving
    ''' therefore drops any sort order that was in ViewState.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjectTypes.GetProjectTypeDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No ProjectType found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
#End Region

#Region " Grid Event "
    ''' <summary>
    ''' Paging rebinds through the sort-aware BindGrid, not the search overload, so an active search
    ''' filter is dropped and the search box is cleared to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_SelectedIndexChanging(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The data key string is later turned into a Guid in GetValuse, so it must hold GUID text.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)

        ' Opens the edit panel, and the stored key switches later saves to the update path.
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Clicking the current sort column flips the direction, and a new column starts ascending. For
    ''' example, Name gives "Name ASC", Name again gives "Name DESC", then ID gives "ID ASC". The
    ''' leading space in " ASC" and " DESC" is what joins the two parts into a valid DataView.Sort
    ''' string.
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
    ''' Refetches the table and applies the stored sort, falling back to the table's default view
    ''' when no column has been sorted yet.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvw As New DataView
        Try
            dt = objProjectTypes.GetProjectTypeDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then

            dvw = New DataView
            dvw.Table = dt
            dvw.Sort = (ViewState("sortExpr") & ViewState("sortExprType"))
        Else
            dvw = dt.DefaultView
        End If
        Return dvw
    End Function
    ''' <summary>
    ''' Builds a filter that matches Name or StatusName as substrings, or ID as a number. Sorting is
    ''' cleared, so results ignore the current sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvw As New DataView
        Try
            dt = objProjectTypes.GetProjectTypeDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        dvw = New DataView
        dvw.Table = dt
        dvw.Sort = String.Empty
        Dim intID As Integer

        Dim strID As String = strSearch
        ' Keeps only the digits for the ID match. For example, "Type 12a" becomes "12", giving
        ' intID 12. With no digits, or with digits beyond Int32 range, TryParse fails and intID
        ' stays 0, so the clause becomes "ID in (0)".
        Dim strregex As New Regex("[^0-9]")
        strID = strregex.Replace(strID, "")
        Int32.TryParse(strID, intID)

        ' Doubles single quotes and brackets [, ], * and %, so DataView LIKE reads them literally.
        ' For example, 50% becomes 50[%], and O'Neil becomes O''Neil.
        Dim strFilterText As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        dvw.RowFilter = "Name LIKE '%" & strFilterText & "%' Or StatusName LIKE '%" & strFilterText & "%' Or ID in (" & intID.ToString & ")"
        Return dvw
    End Function
#End Region

#Region " Get / Set Values "
    ''' <summary>
    ''' Returns the form to add mode: Save and Save More are shown, Update and Delete hidden.
    ''' Clearing IDExpr makes the next GetValuse take the insert branch.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtName.Text = ""
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub
    ''' <summary>
    ''' Loads the record into the form and switches to edit mode. On a load failure the redirect
    ''' ends the request before the form is filled.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProjectType = objProjectTypes.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' IIf evaluates both branches; an ID of 0 shows as an empty box.
        txtID.Text = IIf(objProjectType.ID = 0, "", objProjectType.ID)
        txtName.Text = objProjectType.Name.ToString

        SetValuesStatus(objProjectType.StatusId.ToString)
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The name is JavaScript-encoded, so quotes in it cannot break the confirm script.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ProjectType named " & System.Web.HttpUtility.JavaScriptStringEncode(objProjectType.Name) & " ?')"

    End Sub
#End Region

#Region " Search/ Back/ Add / Cancel "
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty search box shows the full, sort-aware list.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ClearValue()

    End Sub
    Private Sub btnback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub
    Private Sub imgupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        ' Runs only while a row is selected.
        If ViewState("IDExpr") Is Nothing Then Exit Sub
        Try
            ' Reloads the stored record first, so values not on the form keep their stored state
            ' before GetValuse overwrites the edited ones.
            objProjectType = objProjectTypes.GetById(ViewState("IDExpr").ToString)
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
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Suggests the next ID as IDCheck plus one. For example, an IDCheck of 7 puts "8" in the box,
    ''' which the user can still edit.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        Dim intID As Integer = objProjectTypes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = intID.ToString
        upAddIn.Visible = True
    End Sub
#End Region

#Region " Save / Update / Delete Changes "
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") Is Nothing Then Exit Sub
        Try
            ' Sets the record's status to this fixed status GUID and saves it, instead of removing
            ' the row.
            objProjectType = objProjectTypes.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click

        ' After ClearValue, IDExpr is Nothing here, so the insert branch fills creation fields on
        ' the page's fresh ProjectType instance.
        GetValuse()
        SaveValues()
        ClearValue()

        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub
    ''' <summary>
    ''' Like Save, but keeps the panel open and pre-fills the next suggested ID for another entry.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()

        ClearValue()
        Dim intID As Integer = objProjectTypes.IDCheck(Session("ses_objEmployee").AccountId.ToString) + 1
        txtID.Text = intID.ToString
        DataGrid()
    End Sub
    ''' <summary>
    ''' With IDExpr set, it fills modification fields; without it, creation and status fields.
    ''' Account, ID and name are always copied from the form. All timestamps are the current time
    ''' converted to the employee's time zone.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objProjectType.ProjectTypeId = New Guid(ViewState("IDExpr").ToString)
            ' A changed status goes through SetStatusGUID, which replaces objProjectType. That is
            ' why the modification fields are assigned only after this step.
            If objProjectType.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objProjectType = objProjectTypes.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            objProjectType.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectType.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objProjectType.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProjectType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectType.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objProjectType.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objProjectType.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        ' An empty ID box is saved as 0; other text goes through VB's implicit string-to-Integer
        ' conversion.
        objProjectType.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objProjectType.Name = txtName.Text.ToString

    End Sub
    Private Sub SaveValues()
        Try
            ' Only a TSException is redirected to the error page; any other exception from Save
            ' propagates.
            objProjectTypes.Save(objProjectType, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region

#Region " Functions "
    ''' <summary>
    ''' Returns Guid.Empty when the list has no items, because the function's return value is never
    ''' assigned.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function
#End Region

#Region " Export "
    ''' <summary>
    ''' Writes the grid's HTML rendering as a .doc download. Response.End stops the page, so its
    ''' normal markup is not appended to the file.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim myResponse As HttpResponse = HttpContext.Current.Response

        myResponse.Clear()
        myResponse.Charset = ""
        myResponse.ContentType = "application/vnd.ms-word "
        myResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg2 As New DataGrid()
                Try
                    dg2.DataSource = objProjectTypes.GetProjectTypeDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)

                Catch ex As Exception
                    Session("ses_objException") = ex
                    myResponse.Redirect("ErrorPage.aspx")
                End Try
                dg2.DataBind()
                dg2.RenderControl(hw)
                myResponse.Write(sw.ToString())
                myResponse.End()
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Same HTML rendering as the Word export, sent with the Excel content type and an .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim myResponse As HttpResponse = HttpContext.Current.Response

        myResponse.Clear()
        myResponse.Charset = ""

        myResponse.ContentType = "application/vnd.ms-excel"
        myResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objProjectTypes.GetProjectTypeDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    myResponse.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                myResponse.Write(sw.ToString())
                myResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' The rendered HTML is parsed by iTextSharp's HTMLWorker into an A4 document with margins of
    ''' 10, 10, 10 and 0 points. The PdfWriter must be bound to the output stream before Open, and
    ''' Close finishes the PDF before the flush.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim myResponse As HttpResponse = HttpContext.Current.Response
        myResponse.Clear()
        myResponse.Charset = ""
        myResponse.ContentType = "application/pdf"
        myResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New DataGrid()
                Try
                    dg.DataSource = objProjectTypes.GetProjectTypeDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    myResponse.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, myResponse.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                myResponse.Flush()
                myResponse.End()
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Writes the header row, then one line per data row, each value followed by a comma and each
    ''' line ended by CRLF, so every line carries a trailing comma. Only data values pass through
    ''' CsvField; column names are written as they are.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True

        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt As New DataTable

        Try
            dt = objProjectTypes.GetProjectTypeDataTable(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Dim sb As New StringBuilder()
        For k As Integer = 0 To dt.Columns.Count - 1
            'add separator
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                'add separator
                sb.Append(CsvField(dt.Rows(i)(k).ToString()) + ",")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub
    ''' <summary>
    ''' Quotes a value containing a comma, double quote, CR or LF, and doubles any inner quotes. For
    ''' example, the input a"b,c becomes the field "a""b,c"; text with none of these characters is
    ''' returned unchanged.
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function
#End Region

End Class
