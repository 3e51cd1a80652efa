' Runs the page where users list, search, sort, add, edit, delete and export Status records, each
' linked to a status type. Page_Load checks the session, sets the page chrome and reads the
' account's page size. Only on the first request does it bind the grid and the status-type
' dropdown. Selecting a row loads that record into the form through SetValue and keeps its id in
' ViewState("IDExpr"). The save, update and delete handlers then run GetValuse, SaveValues,
' ClearValue and DataGrid in that order. Sort state in ViewState("sortExpr") and
' ViewState("sortExprType") is applied by BindGrid, and the export buttons query again with the
' id-less column list.
Imports System.Data
Imports System.Data.SqlClient
Imports System
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Web.UI
Imports System.Web
Imports System.Web.UI.WebControls
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser


Partial Public Class Status
    Inherits System.Web.UI.Page

#Region "Class Member variables"
    ''' <summary>
    ''' Page_Load replaces this on every request with the preferences looked up for the signed-in
    ''' account.
    ''' </summary>
    Private GeneralPreferences As New TTS.GeneralPreferences
    Private GeneralPreferencess As New TTS.GeneralPreferencess
    ''' <summary>
    ''' Holds the record being edited for this request only, since a new page instance is built per
    ''' postback; the update handler reloads it by id before GetValuse overwrites its fields.
    ''' </summary>
    Private objStatus As New TTS.Status
    Private objStatuss As New TTS.Statuss
    Private dt As New DataTable
    ''' <summary>
    ''' Columns shown in the grid. The StatusTypeName alias is the column name that the search row
    ''' filter and sorting refer to.
    ''' </summary>
    Dim strField() As String = {"tblStatus.StatusId", "tblStatus.Name", "tblStatusType.Name as StatusTypeName "}
    ''' <summary>
    ''' Columns used by the four exports: no StatusId, and the type appears as its raw StatusTypeId
    ''' rather than its name.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblStatus.Name", "tblStatus.StatusTypeId"}
    ''' <summary>
    ''' A left outer join keeps statuses whose type row is missing; their StatusTypeName comes back
    ''' as DBNull.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatusType on tblStatus.StatusTypeId = tblStatusType.StatusTypeId"}
#End Region

#Region "Page Events"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()

        End If
        ' Runs on postbacks too, so file privileges and header text are set on every request, not
        ' just the first.
        LoadTag()

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Late-bound call on the session object: ses_objEmployee must hold an object with an
        ' AccountId member, or this line throws at run time.
        GeneralPreferences =
                    CType(GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString()), TTS.GeneralPreferences)
        ' Dropdown items and grid rows bound here are carried across postbacks by view state, so
        ' later handlers do not rebind them unless they change data.
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim tagNaviagan As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            tagNaviagan.AddLink("Status", "Status.aspx")
            Dim tagMenu As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Application Setup"
            tagMenu.strMenuSub = "Status"
            DataGrid()
            StatusTypeDropDown()
        End If

    End Sub
#End Region

#Region "Load Controls"
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = "Status"
        Dim tagFormA As FormTagA = CType(Page.FindControl("tagFormA"), FormTagA)
        tagFormA.strHeader = "Status"
        Dim tagFormC As FormTagC = CType(Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = "Status"
    End Sub
#End Region

#Region "Status Type dropdown"
    Private Sub StatusTypeDropDown()
        Dim objStatusType As New TTS.StatusType
        Dim objStatusTypes As New TTS.StatusTypes
        Dim arrStatusType As New ArrayList
        Try
            arrStatusType = objStatusTypes.GetStatusTypes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddStatusType.DataSource = arrStatusType
        ddStatusType.DataValueField = "StatusTypeId"
        ddStatusType.DataTextField = "Name"
        ddStatusType.DataBind()
    End Sub
    Private Sub SetStatusTypeDropdown()
        ' Comparing a Guid to Nothing tests for Guid.Empty, so a record with no id leaves the
        ' dropdown selection alone; otherwise the loop selects the item whose value string equals
        ' the type id string.
        If objStatus.StatusId = Nothing Then
        Else
            For i As Integer = 0 To ddStatusType.Items.Count - 1
                If objStatus.StatusTypeId.ToString() = ddStatusType.Items(i).Value Then
                    ddStatusType.SelectedIndex = i
                    ddStatusType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Grid view Events"


    ''' <summary>
    ''' Binds the raw table, with no sort view, so after a save or delete the grid drops the current
    ''' ordering even though ViewState still holds it for the next sort click.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objStatuss.GetStatusDataTable(True, "", "", "", "", True, strField, strJoin, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        If (dt.Rows.Count <= 0) Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>" & "(No Status found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Paging rebinds through the sort-aware BindGrid(), not the search overload, so any search
    ''' filter is dropped and the search box is emptied to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub
    Private Sub Grd_SelectedIndexChanging(sender As Object, e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The row's data key is the status id; SetValue switches the form to edit mode, and
        ' storing the id in ViewState lets the later update or delete postback find the record.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""

    End Sub
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column flips the direction, and a new column starts ascending.
        ' Example: Name gives "Name ASC", Name again gives "Name DESC", then StatusTypeName gives
        ' "StatusTypeName ASC". The leading space lets the type append straight after the column
        ' name.
        If ViewState("sortExpr") = e.SortExpression Then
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

        ViewState("sortExpr") = CStr(e.SortExpression)
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Queries again on every call because dt is not kept between postbacks. Without a stored sort
    ''' it returns the table's unsorted default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvw As New DataView
        Try
            dt = objStatuss.GetStatusDataTable(True, "", "", "", "", True, strField, strJoin, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not ViewState("sortExpr") Is Nothing Then
            dvw = New DataView()
            dvw.Table = dt
            dvw.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else

            dvw = dt.DefaultView
        End If
        Return dvw
    End Function
    ''' <summary>
    ''' The search overload always starts unsorted and filters rows instead of applying the stored
    ''' sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView

        Dim dvw As New DataView
        Try
            dt = objStatuss.GetStatusDataTable(True, "", "", "", "", True, strField, strJoin, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dvw = New DataView()
        dvw.Table = dt
        dvw.Sort = String.Empty
        Dim txt As String = strSearch
        Dim regex As New Regex("[^0-9]")
        txt = regex.Replace(txt, "")
        Dim iX As Integer
        Int32.TryParse(txt, iX)
        ' Single quotes are doubled to stay inside the filter's string literal, and [ ] * % are
        ' bracketed so LIKE matches them literally. Example: O'Neil becomes O''Neil, and 50%
        ' becomes 50[%]. Rows match when the text occurs anywhere in Name or StatusTypeName.
        Dim strFilter As String = Regex.Replace(strSearch.Replace("'", "''"), "[\[\]\*%]", "[$0]")
        dvw.RowFilter = "Name LIKE '%" & strFilter & "%' Or StatusTypeName LIKE '%" & strFilter & "%'"
        Return dvw
    End Function
#End Region

#Region "All Private Functions and Events"


    ''' <summary>
    ''' Puts the form back into add mode: empties the inputs, drops the grid selection and stored
    ''' id, shows the save buttons and hides update and delete.
    ''' </summary>
    Private Sub ClearValue()


        txtName.Text = ""
        ddStatusType.SelectedIndex = -1
        Grd.SelectedIndex = -1
        ' With no stored id, GetValuse leaves StatusId at whatever the fresh objStatus holds.
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub
    ''' <summary>
    ''' Loads the record, fills the form and switches the buttons to edit mode. The name is
    ''' JavaScript-encoded so quotes in it cannot break the inline confirm script on the delete
    ''' button.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)

        Try

            objStatus = objStatuss.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtName.Text = objStatus.Name.ToString()
        SetStatusTypeDropdown()

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete Status named " & HttpUtility.JavaScriptStringEncode(objStatus.Name) & " ?')"
    End Sub


    ''' <summary>
    ''' Empty search text falls back to the full, sorted list. ClearValue afterwards leaves edit
    ''' mode, because the grid rows may have moved.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String
        strSearch = txtSearch.Text.ToString()
        If (strSearch.Length > 0) Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ClearValue()
    End Sub
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Reloads the stored record first so any fields the form does not show keep their saved
    ''' values, and only name and type are overwritten. Nothing happens if no row was selected.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objStatus = objStatuss.GetById(ViewState("IDExpr").ToString())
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

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ClearValue()

        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes by the id kept from the last row selection and does nothing if none is stored.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objStatuss.DeleteStatus(ViewState("IDExpr").ToString())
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

    ''' <summary>
    ''' Closes the add panel after saving, whereas btnSaveMore leaves upAddIn open for the next
    ''' entry.
    ''' </summary>
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click

        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form into objStatus. It needs a selected dropdown item whose value parses as a
    ''' Guid, because New Guid throws on any other string and SelectedItem is Nothing when the list
    ''' is empty.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If Not ViewState("IDExpr") Is Nothing Then
            objStatus.StatusId = New Guid(ViewState("IDExpr").ToString())
        End If

        objStatus.Name = txtName.Text.ToString()
        objStatus.StatusTypeId = New Guid(ddStatusType.SelectedItem.Value)

    End Sub


    ''' <summary>
    ''' Only TTS.TSException is sent to the error page; any other exception from Save propagates to
    ''' the caller.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objStatuss.Save(objStatus, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' If the list is empty, no assignment happens and the function returns the default,
    ''' Guid.Empty.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If (dd.Items.Count > 0) Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function

#End Region

#Region " Export To Word, Excel, CSV, PDF "
    ''' <summary>
    ''' Clears the page's pending output, binds a throwaway DataGrid to every row with the export
    ''' columns, and renders it to HTML. That HTML is sent under a .doc filename, and Response.End
    ''' stops the normal page render from being appended.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        ' This local variable shadows the page's Response property; both refer to the current
        ' request's response.
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim Grd2 As New DataGrid
                Try
                    Grd2.DataSource = objStatuss.GetStatusDataTable(True, "", "", "", "", True, strFieldWithoutId, strJoin, "")
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                Grd2.DataBind()
                Grd2.RenderControl(hw)
                Response.Write(sw.ToString())
                Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same HTML-rendering approach as the Word export, only with an Excel content type
    ''' and a .xls filename.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim Grd2 As New DataGrid
                Try
                    Grd2.DataSource = objStatuss.GetStatusDataTable(True, "", "", "", "", True, strFieldWithoutId, strJoin, "")
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                Grd2.DataBind()
                Grd2.RenderControl(hw)

                Response.Write(sw.ToString())
                Response.End()
            End Using
        End Using
    End Sub

    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response

        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                'To Export all pages
                Dim Grd2 As New DataGrid
                Try
                    Grd2.DataSource = objStatuss.GetStatusDataTable(True, "", "", "", "", True, strFieldWithoutId, strJoin, "")
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                Grd2.DataBind()
                Grd2.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                ' The rendered HTML table is parsed by iTextSharp's HTMLWorker into an A4 document
                ' with 10-point left, right and top margins and no bottom margin. The PDF is
                ' written directly to the output stream and must be closed before Flush to be
                ' complete.
                Dim pdfDoc As New Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.Flush()
                Response.[End]()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds the CSV by hand. The header is the bare column names, each followed by a comma, so
    ''' every line ends with a trailing comma. Data cells are quoted with inner quotes doubled, and
    ''' lines end with CRLF. Example: He said "hi" is written as "He said ""hi""",
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim objDT As New DataTable
        Try
            objDT = objStatuss.GetStatusDataTable(True, "", "", "", "", True, strFieldWithoutId, strJoin, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Dim sb As New System.Text.StringBuilder()
        For k As Integer = 0 To objDT.Columns.Count - 1
            'add separator
            sb.Append(objDT.Columns(k).ColumnName + ","c)
        Next
        'append new line 
        sb.Append(vbCr & vbLf)
        ' Writes one line per row and one quoted cell per column, in the column order of the
        ' export query.
        For j As Integer = 0 To objDT.Rows.Count - 1
            For k As Integer = 0 To objDT.Columns.Count - 1
                'add separator
                sb.Append("""" & objDT.Rows(j)(k).ToString().Replace("""", """""") & """" + ","c)
            Next
            'append new line 
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()

    End Sub

#End Region


End Class
