' Lists menu group records in a paged, sortable grid for a signed-in user, and lets them search,
' add, edit and delete records through an inline form panel, or download the list as Word, Excel,
' PDF or CSV. Page_Load checks the session, sets up the tag controls and, on the first request
' only, binds the grid through DataGrid. Later postbacks rebind through the BindGrid overloads,
' which query the whole table again and then sort or filter it in memory with a DataView. The
' selected record's key is carried between postbacks in ViewState("IDExpr"): selection sets it,
' ClearValue removes it, and GetValuse copies it onto the record when it is present. Every save
' path runs GetValuse, then SaveValues, then ClearValue, then DataGrid, so the form goes back to
' add mode and the grid shows the stored data.
Imports System.Web
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Web.HttpServerUtility
Imports System.Drawing.Color
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.IO.StringReader
Imports System.Web.UI.HtmlTextWriter
Imports TTS
Imports System.Net.Configuration
Imports System.Web.Util
Imports System.Data.SqlTypes

Partial Class MenuGroup
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Page_Load replaces this instance with the account's stored preferences before its PageSize
    ''' is read.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess

#Region "Variables"

    Dim objMenuGroup As New TTS.MenuGroup
    Dim objMenuGroups As New TTS.MenuGroups
    Dim dt As New DataTable
    ''' <summary>
    ''' The grid query includes the id column so each row carries its key, while the exports use
    ''' strFieldWithoutId so the id is never written to a downloaded file.
    ''' </summary>
    Dim strField() As String = {"tblMenuGroup.MenuGroupId", "tblMenuGroup.Name", "tblMenuGroup.Description", "tblMenuGroup.SequenceOrder"}
    Dim strFieldWithoutId() As String = {"tblMenuGroup.Name", "tblMenuGroup.Description", "tblMenuGroup.SequenceOrder"}
    ''' <summary>
    ''' No joins are passed, so every query reads tblMenuGroup alone.
    ''' </summary>
    Dim strJoin() As String = {}

#End Region

#Region "Page Load"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without the session object type the user is treated as not signed in, and the redirect
        ' ends the request before any grid work runs.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' Runs on every request, postbacks included, so the headers and file privileges are
        ' applied each time.
        LoadTag()

        ' Registered on each load so the client script runs again after partial postbacks.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())

        If Not IsPostBack Then
            ' The page size comes from preferences only on the first load; later postbacks keep
            ' the grid's existing setting.
            Grd.PageSize = GeneralPreferences.PageSize.Size
            With CType(Me.Page.FindControl("tagNavigation"), NavigationTag)
                .AddLink("MenuGroup", "MenuGroup.aspx")
            End With
            With CType(Me.Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Application Setup"
                .strMenuSub = "Menu Group"
            End With
            DataGrid()
        End If
    End Sub

#End Region

#Region "Load Tag"

    Private Sub LoadTag()
        With CType(Me.Page.FindControl("tagStartTags"), StartTags)
            .SetFilePrivileges()
        End With
        With CType(Me.Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = "Menu Groups"
        End With
        With CType(Me.Page.FindControl("tagFormA"), FormTagA)
            .strHeader = "Menu Group"
        End With
        With CType(Me.Page.FindControl("tagFormC"), FormTagC)
            .strHeader = "Menu Groups"
        End With
    End Sub

#End Region

#Region "Grid Session"

    ''' <summary>
    ''' Binds the unsorted, unfiltered table. ViewState("sortExpr") is left as it is, so the next
    ''' paging or sorting call brings the saved sort back.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objMenuGroups.GetMenuGroupDataTable("", "", "", 0, strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        ' An empty result hides nothing in the grid but shows a no-records message in its place.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Menu Group found)"
        End If

    End Sub

#End Region

#Region "Grid Functions"

    ''' <summary>
    ''' Rebinding through BindGrid() keeps the current sort but drops any search filter, so the
    ''' search box is cleared to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Loads the chosen record into the form and keeps its key in ViewState, where the update and
    ''' delete handlers read it.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles Grd.Sorting
        ' Clicking the same column flips the direction, and a new column starts ascending. For
        ' example, Name gives " ASC", Name again gives " DESC", and then Description gives " ASC".
        ' The leading space lets the value be appended straight after the column name.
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

        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Queries the full table again on each call. With a saved sort, "Name" &amp; " DESC" becomes
    ''' the DataView sort "Name DESC"; otherwise the table's default view is returned in query
    ''' order.
    ''' </summary>
    Private Function BindGrid() As DataView

        Dim dv As New DataView
        Try
            dt = objMenuGroups.GetMenuGroupDataTable("", "", "", 0, strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not ViewState("sortExpr") Is Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If
        Return dv

    End Function

    ''' <summary>
    ''' Filters the whole table by the search text against Name, Description and SequenceOrder, and
    ''' ignores any saved sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView

        Dim dv As New DataView

        Try
            dt = objMenuGroups.GetMenuGroupDataTable("", "", "", 0, strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty

        ' Only the digits are kept for the SequenceOrder match, so "ab12c3" becomes 123. With no
        ' digits, or a number too big for Integer, TryParse leaves 0, and rows whose SequenceOrder
        ' is 0 also match.
        Dim numOnlyStr As String = strSearch
        Dim numOnly As Regex = New Regex("[^0-9]")
        numOnlyStr = numOnly.Replace(numOnlyStr, "")
        Dim tryInt As Integer
        Integer.TryParse(numOnlyStr, tryInt)
        ' Quotes are doubled, and [, ], * and % are wrapped in brackets so RowFilter treats them
        ' literally. For example, "50%" becomes "50[%]" and "a'b" becomes "a''b".
        Dim strFilter As String = strSearch.Replace("'", "''")
        strFilter = Regex.Replace(strFilter, "[\[\]\*%]", "[$0]")
        dv.RowFilter = "Name LIKE '%" + strFilter + "%' Or Description LIKE '%" + strFilter + "%' Or SequenceOrder in (" & tryInt & ")"
        Return dv

    End Function

#End Region

#Region "Grid Functions"

    ''' <summary>
    ''' Returns the form to add mode. Clearing IDExpr means the next GetValuse sets no id, and the
    ''' update and delete handlers do nothing.
    ''' </summary>
    Private Sub ClearValue()
        txtName.Text = ""
        txtDescription.Text = ""
        txtSequenceOrder.Text = ""
        Grd.SelectedIndex = -1

        ViewState("IDExpr") = Nothing

        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False

    End Sub

    ''' <summary>
    ''' Switches the form to edit mode by hiding the add buttons and showing update and delete.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)

        Try
            objMenuGroup = objMenuGroups.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtName.Text = objMenuGroup.Name.ToString()
        txtDescription.Text = objMenuGroup.Description.ToString()
        ' A stored 0 is shown as an empty box, which mirrors GetValuse turning an empty box back
        ' into 0.
        txtSequenceOrder.Text = IIf(objMenuGroup.SequenceOrder = 0, "", objMenuGroup.SequenceOrder)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The name is JavaScript-encoded so quotes in it cannot break the confirm string. If the
        ' user cancels, the dialog returns false and no delete postback is sent.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete MenuGroup named " + HttpUtility.JavaScriptStringEncode(objMenuGroup.Name) + " ?')"

    End Sub

#End Region

#Region "Button Clicks"

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()

        ' An empty search box shows all rows, using the saved sort.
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

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click

        ' The record is reloaded from the store before the form values overwrite it, so any
        ' property the form doesn't show keeps its stored value.
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objMenuGroup = objMenuGroups.GetById(ViewState("IDExpr").ToString())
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
    ''' Reached only after the user accepts the confirm dialog set up in SetValue.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objMenuGroups.DeleteMenuGroup(ViewState("IDExpr").ToString())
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
    ''' Save is visible only in add mode, where IDExpr is Nothing, so it stores the new record held
    ''' in this request's objMenuGroup.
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
    ''' Same as imgSave, except the panel stays open so another record can be entered.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

#End Region

#Region "Fill ID Value"
    ''' <summary>
    ''' Copies the form into objMenuGroup. An id is set only when a record was selected.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        'ID
        If Not ViewState("IDExpr") Is Nothing Then
            objMenuGroup.MenuGroupId = New Guid(ViewState("IDExpr").ToString())
        End If

        objMenuGroup.Name = txtName.Text.ToString()
        objMenuGroup.Description = txtDescription.Text.ToString()
        Try
            ' An empty box stores 0. Text that can't convert to the SequenceOrder type throws on
            ' assignment and sends the user to the error page.
            objMenuGroup.SequenceOrder = IIf(txtSequenceOrder.Text = "", 0, txtSequenceOrder.Text)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Only TTS.TSException is caught here; any other exception propagates out of the handler.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objMenuGroups.Save(objMenuGroup, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
#End Region

#Region "Export"

    ''' <summary>
    ''' Writes the rendered HTML table with a Word content type. Response.End stops the page so its
    ''' own markup is not added to the download.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click

        ' This local variable hides the page's Response property but refers to the same current
        ' response.
        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-word "
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim objGrid As New DataGrid
                Try
                    objGrid.DataSource = objMenuGroups.GetMenuGroupDataTable("", "", "", 0, strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

                objGrid.DataBind()
                objGrid.RenderControl(hw)
                Response.Write(sw.ToString)
                Response.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Uses the same HTML-table approach as the Word export, served with an Excel content type and
    ''' an .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click

        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim objGrid As New DataGrid
                Try
                    objGrid.DataSource = objMenuGroups.GetMenuGroupDataTable("", "", "", 0, strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

                objGrid.DataBind()
                objGrid.RenderControl(hw)
                Response.Write(sw.ToString)
                Response.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Renders the table to HTML and converts it with iTextSharp's HTMLWorker into an A4 PDF. The
    ''' margins are 10 points on the left, right and top and 0 at the bottom.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click

        Dim Response As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        Response.Clear()
        Response.Charset = ""
        Response.ContentType = "application/pdf"
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim objGrid As New DataGrid
                Try
                    objGrid.DataSource = objMenuGroups.GetMenuGroupDataTable("", "", "", 0, strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

                objGrid.DataBind()
                objGrid.RenderControl(hw)
                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open, and Close must come before Flush so the
                ' finished PDF reaches the output stream.
                PdfWriter.GetInstance(pdfDoc, Response.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                Response.Flush()
                Response.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Builds a header line of column names, then one line per row. Each field is followed by a
    ''' comma, trailing one included, and each line ends with CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim objtable As New DataTable
        Dim objStringBuilder As New StringBuilder

        Try
            objtable = objMenuGroups.GetMenuGroupDataTable("", "", "", 0, strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To objtable.Columns.Count - 1
            'add separator
            objStringBuilder.Append(objtable.Columns(k).ColumnName + ","c)
        Next
        'append new line

        objStringBuilder.Append(vbCr & vbLf)
        ' Data values go through CsvField; the header names above are written without quoting.
        For i As Integer = 0 To objtable.Rows.Count - 1
            For k As Integer = 0 To objtable.Columns.Count - 1
                'add separator
                objStringBuilder.Append(CsvField(objtable.Rows(i)(k).ToString()) + ","c)
            Next
            'append new line
            objStringBuilder.Append(vbCr & vbLf)
        Next
        Response.Output.Write(objStringBuilder.ToString())
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Quotes a field only when it contains a comma, a quote or a line break, and doubles any inner
    ''' quotes. For example, He said "hi", x becomes "He said ""hi"", x".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & strValue.Replace("""", """""") & """"
        End If
        Return strValue
    End Function

#End Region

End Class
