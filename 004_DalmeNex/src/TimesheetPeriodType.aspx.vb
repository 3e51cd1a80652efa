' Code-behind for a page where signed-in users list, search, sort, page, add, edit, soft-delete
' and export timesheet period types for their account. Every list query goes through
' objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable, using the column and join arrays
' declared below. ViewState("IDExpr") holds the key of the grid row being edited: SetValue fills
' it, ClearValue empties it, and GetValuse checks it to choose between updating and inserting.
' Each save handler must run GetValuse (or SetStatusGUID), then SaveValues, then ClearValue and
' DataGrid, so the form is reset and the grid shows the stored data. Data-access failures are put
' in Session and the user is sent to ErrorPage.aspx.
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Collections
Imports System.Text
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Class TimesheetPeriodType
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the record being built or edited; on the edit and delete paths it is replaced by
    ''' objects returned from GetById or SetStatusGUID.
    ''' </summary>
    Private objTimesheetPeriodType As New TTS.TimesheetPeriodType
    Private objTimesheetPeriodTypes As New TTS.TimesheetPeriodTypes
    Private bSetStatusEnabeDisable As Boolean = True

#Region "Page Events"

    ''' <summary>
    ''' Shared by DataGrid and both BindGrid overloads; each of them reloads it from the database
    ''' before binding.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' SQL select list in which 1/1/1900 means "no date": a CASE shows an empty string for it, and
    ''' otherwise shows the date in SQL Server style 107 ("Mon dd, yyyy"), cut to its first 12
    ''' characters. The aliases become the DataTable column names that the search filter and sorting
    ''' use.
    ''' </summary>
    Private strField() As String = {"tblTimesheetPeriodType.TimesheetPeriodTypeId", "tblTimesheetPeriodType.Name", "CASE WHEN InitialDayPeriod > '1/1/1900' THEN LEFT(CONVERT(VARCHAR,InitialDayPeriod, 107), 12) ELSE '' END as InitialDayPeriod", "CASE WHEN InitialDayMonth > '1/1/1900' THEN LEFT(CONVERT(VARCHAR,InitialDayMonth, 107), 12) ELSE '' END as InitialDayMonth", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' The same list without the key column, used for the Word, Excel, PDF and CSV exports so the
    ''' key is not included in the files.
    ''' </summary>
    Private strFieldWithoutId() As String = {"tblTimesheetPeriodType.Name", "CASE WHEN InitialDayPeriod > '1/1/1900' THEN LEFT(CONVERT(VARCHAR,InitialDayPeriod, 107), 12) ELSE '' END as InitialDayPeriod", "CASE WHEN InitialDayMonth > '1/1/1900' THEN LEFT(CONVERT(VARCHAR,InitialDayMonth, 107), 12) ELSE '' END as InitialDayMonth", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' A left outer join keeps period types whose StatusId matches no status row; those rows get a
    ''' null StatusName.
    ''' </summary>
    Private strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblTimesheetPeriodType.StatusId = tblStatus.StatusId"}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing session object type is taken to mean no login, so the request is sent to the
        ' login page before any control is used.
        If (Session("ses_object_type") Is Nothing) Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Runs on every request, postbacks included, so the privilege check and header texts are
        ' applied each time.
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        If (Not IsPostBack) Then
            CType(Page.FindControl("tagNavigation"), NavigationTag).AddLink("Timesheet Period Type", "TimesheetPeriodType.aspx")
            With CType(Page.FindControl("tagMenu"), MenuTag)
                .strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
                .strMenuItem = "Timesheet Setup"
                .strMenuSub = "Timesheet Period Type"
            End With

            ' The grid and status list are loaded only on the first request; on postbacks they are
            ' restored from view state.
            DataGrid()
            FillStatusRadioList()
        End If

    End Sub

    Private Sub LoadTag()
        With CType(Page.FindControl("tagStartTags"), StartTags)
            .SetFilePrivileges()
        End With

        With CType(Page.FindControl("tagHeader"), HeaderTag)
            .strHeader = "Timesheet Period Types"
        End With

        With CType(Page.FindControl("tagFormA"), FormTagA)
            .strHeader = "Timesheet Period Type"
        End With

        With CType(Page.FindControl("tagFormC"), FormTagC)
            .strHeader = "Timesheet Period Types"
        End With


    End Sub
#End Region

#Region "List data & Search"
    Private Sub DataGrid()
        Try
            ' The only filter argument that is not empty or the 1/1/1900 sentinel is the signed-in
            ' employee's account id, taken from Session.
            dt = objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable(True, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch oException As Exception
            Session("ses_objException") = oException
            Response.Redirect("ErrorPage.aspx")

        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Timesheet Period Type found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
	Private Sub FillStatusRadioList()
        ' Clear the status data
        Dim objStatusDS As DataSet
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList

        Try
            ' The third argument is bSetStatusEnabeDisable, which the shown code never changes
            ' from True.
            arrStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch oException As Exception 'Deal with the exception
            Session("ses_objException") = oException
            Response.Redirect("ErrorPage.aspx")

        End Try

        ' Update the status 
        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Selects the first status before binding, so a new form starts on the first item in the
        ' list.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()

    End Sub

    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        ' Paging rebinds through BindGrid() with no argument, so any earlier search filter is
        ' dropped and the search box is emptied to match; any saved sort is kept.
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ' The grid's DataKeys supply the record key, so the form is loaded from the database
        ' rather than from the formatted grid text.
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ' Storing the key makes later saves in GetValuse take the edit path, and lets the delete
        ' and update handlers run.
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub

    Private Sub SetValue(ByVal nID As String)
        Try
            objTimesheetPeriodType = objTimesheetPeriodTypes.GetById(nID)
        Catch oException As Exception 'Deal with the exception
            Session("ses_objException") = oException
            Response.Redirect("ErrorPage.aspx")

        End Try
        txtName.Text = objTimesheetPeriodType.Name
        ' The 1/1/1900 sentinel is shown as an empty box; any other date is put into the text box
        ' through IIf's Object result and an implicit conversion.
        txtInitialDayPeriod.Text = IIf(objTimesheetPeriodType.InitialDayPeriod = #1/1/1900#, "", objTimesheetPeriodType.InitialDayPeriod)
        txtInitialDayMonth.Text = IIf(objTimesheetPeriodType.InitialDayMonth = #1/1/1900#, "", objTimesheetPeriodType.InitialDayMonth)
        SetValuesStatus(objTimesheetPeriodType.StatusId.ToString)
        ' In edit mode only Delete and Update are shown; ClearValue reverses these four settings.
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' JavaScriptStringEncode escapes quotes in the name, so a name containing an apostrophe
        ' cannot end the confirm() string early.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete TimesheetPeriodType named " & HttpUtility.JavaScriptStringEncode(objTimesheetPeriodType.Name) & " ?')"

    End Sub

    Private Sub ClearValue()
        txtName.Text = ""
        txtInitialDayPeriod.Text = ""
        txtInitialDayMonth.Text = ""
        ' Picks the second status item as the default for a new record; the list must contain at
        ' least two items, or setting SelectedIndex throws ArgumentOutOfRangeException.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ' With no key stored, the next GetValuse call takes the insert path.
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Matches by comparing strings, so the id must be formatted like the item values; if no item
    ''' matches, the current selection is left as it is.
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

    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles Grd.Sorting
        ' On the first sort the stored expression is Nothing, which VB compares as an empty
        ' string, so a non-empty column name takes the Else branch and starts at ascending.
        ' Clicking the same column again switches between " ASC" and " DESC"; clicking another
        ' column sets " ASC" again.
        If (ViewState("sortExpr") = e.SortExpression) Then
            If (Not (ViewState("sortExprType")) Is Nothing) Then
                If (ViewState("sortExprType") = " DESC") Then
                    ViewState("sortExprType") = " ASC"
                ElseIf (ViewState("sortExprType") = " ASC") Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ViewState("sortExprType") = " ASC"
        End If
        ' Saved after the comparison above, so the next click is compared with this column.
        ViewState("sortExpr") = e.SortExpression

        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable(True, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch oException As Exception
            Session("ses_objException") = oException
            Response.Redirect("ErrorPage.aspx")

        End Try
        If (Not (ViewState("sortExpr")) Is Nothing) Then
            dv = New DataView
            dv.Table = dt
            ' The direction value keeps its leading space, so "Name" and " DESC" join to the valid
            ' sort string "Name DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
            Return dv
        Else
            Return dt.DefaultView
        End If
    End Function

    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable(True, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strField, strJoin)
        Catch oException As Exception
            Session("ses_objException") = oException
            Response.Redirect("ErrorPage.aspx")

        End Try
        dv = New DataView
        dv.Table = dt
        ' Search results are not sorted, whatever sort is saved in ViewState.
        dv.Sort = String.Empty

        Dim strPattern As String = EscapeLikeValue(strSearch)
        ' Filters on the column aliases from strField. The date columns hold formatted text, so a
        ' search for a month abbreviation matches them as text. For example, the input 50% becomes
        ' the pattern 50[%], which matches a literal percent sign.
        dv.RowFilter = "Name LIKE '%" & strPattern & "%' Or InitialDayPeriod  LIKE '%" & strPattern & "%' Or StatusName  LIKE '%" & strPattern & "%' Or InitialDayMonth  LIKE '%" & strPattern & "%'"

        Return dv

    End Function

    ''' <summary>
    ''' Escapes a value for a DataView LIKE pattern: the wildcard and bracket characters are put
    ''' inside brackets so they count as literal, and a single quote is doubled so it does not end
    ''' the string literal. For example, a[b's becomes a[[]b''s.
    ''' </summary>
    Private Shared Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sb As New StringBuilder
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
        Return sb.ToString
    End Function

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString
        ' An empty box shows the full list, with the saved sort applied, instead of filtering for
        ' an empty pattern.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub

#End Region

    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        ' Works only while a row is selected; it sets a fixed status id on the record through
        ' SetStatusGUID and saves the returned object, so the row is not removed from the table.
        If (ViewState("IDExpr") IsNot Nothing) Then
            Try
                objTimesheetPeriodType = objTimesheetPeriodTypes.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch oException As Exception 'Deal with the exception
                Session("ses_objException") = oException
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
        ' With no key in ViewState, GetValuse fills the field object, which is new for this
        ' request, and saving it inserts a record.
        GetValuse()
        SaveValues()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        ' The same as imgSave, except the form panel stays open so another record can be entered
        ' right away.
        SaveValues()
        ClearValue()
        DataGrid()
    End Sub

    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If (ViewState("IDExpr") IsNot Nothing) Then
            Try
                ' The stored record is loaded first, so fields the form does not cover keep their
                ' saved values when GetValuse overwrites the others.
                objTimesheetPeriodType = objTimesheetPeriodTypes.GetById(ViewState("IDExpr"))
            Catch oException As Exception 'Deal with the exception
                Session("ses_objException") = oException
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

    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If (ViewState("IDExpr") IsNot Nothing) Then
            ' For Editing the user
            objTimesheetPeriodType.TimesheetPeriodTypeId = New Guid(ViewState("IDExpr").ToString)
            ' A status change goes through SetStatusGUID, and its returned object replaces the
            ' field, so the assignments below are applied to that object.
            If (objTimesheetPeriodType.StatusId <> New Guid(radStatus.SelectedItem.Value)) Then
                objTimesheetPeriodType = objTimesheetPeriodTypes.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If

            ' Times are converted into the employee's time zone from Session;
            ' FindSystemTimeZoneById throws if that id is not known to the server.
            objTimesheetPeriodType.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheetPeriodType.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)

        Else ' For adding the user
            objTimesheetPeriodType.StatusId = New Guid(radStatus.SelectedItem.Value)
            objTimesheetPeriodType.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))


            objTimesheetPeriodType.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objTimesheetPeriodType.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objTimesheetPeriodType.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objTimesheetPeriodType.Name = txtName.Text.ToString

        ' An empty box stores the 1/1/1900 "no date" sentinel; any other text is converted
        ' implicitly to a Date, and text that cannot be read as a date throws at this point.
        objTimesheetPeriodType.InitialDayPeriod = IIf(txtInitialDayPeriod.Text = "", #1/1/1900#, txtInitialDayPeriod.Text)
        objTimesheetPeriodType.InitialDayMonth = IIf(txtInitialDayMonth.Text = "", #1/1/1900#, txtInitialDayMonth.Text)
    End Sub

    Private Sub SaveValues()
        Try
            ' Only TTS.TSException is caught here; any other exception from Save is not handled by
            ' this method.
            objTimesheetPeriodTypes.Save(objTimesheetPeriodType, False, True)

        Catch oException As TTS.TSException 'Deal with the exception
            Session("ses_objException") = oException
            Response.Redirect("ErrorPage.aspx")

        End Try


    End Sub
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Within these export handlers DataGrid means the web control type, not this page's DataGrid
    ''' method. The grid is rendered to HTML and sent as a Word attachment.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim oResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        oResponse.Clear()
        oResponse.Charset = ""
        oResponse.ContentType = "application/vnd.ms-word "

        oResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                'get your datasource here:
                Try
                    dg.DataSource = objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable(True, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch oException As Exception
                    Session("ses_objException") = oException
                    oResponse.Redirect("ErrorPage.aspx")

                End Try

                'bind the datagrid
                dg.DataBind()
                dg.RenderControl(hw)
                oResponse.Write(sw.ToString())
                ' Ending the response stops the normal page render, so the download contains only
                ' the grid HTML.
                oResponse.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sends the same rendered HTML table, labelled as an Excel file; the spreadsheet program opens
    ''' the HTML table.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim oResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        oResponse.Clear()
        oResponse.Charset = ""
        oResponse.ContentType = "application/vnd.ms-excel"
        oResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dg As New DataGrid()

                'get your datasource here:
                Try
                    dg.DataSource = objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable(True, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch oException As Exception
                    Session("ses_objException") = oException
                    oResponse.Redirect("ErrorPage.aspx")

                End Try

                'bind the datagrid
                dg.DataBind()
                dg.RenderControl(hw)
                oResponse.Write(sw.ToString())
                oResponse.[End]()
            End Using
        End Using
    End Sub

    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim oResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        oResponse.Clear()
        oResponse.Charset = ""
        oResponse.ContentType = "application/pdf"

        oResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New DataGrid()

                'get your datasource here:
                Try
                    dg.DataSource = objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable(True, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
                Catch oException As Exception
                    Session("ses_objException") = oException
                    oResponse.Redirect("ErrorPage.aspx")

                End Try

                'bind the datagrid
                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                ' Builds an A4 document with margins of 10 points on the left, right and top and
                ' none at the bottom.
                Dim pdfDoc As New iTextSharp.text.Document(PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The PDF is written straight to the response stream, so nothing else may be
                ' written to the response before Close.
                PdfWriter.GetInstance(pdfDoc, oResponse.OutputStream)
                pdfDoc.Open()
                ' HTMLWorker turns the rendered table HTML into PDF elements inside the open
                ' document.
                htmlparser.Parse(sr)
                pdfDoc.Close()

                oResponse.[End]()
            End Using
        End Using

    End Sub

    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        ' This local table hides the page-level dt, so the export does not change the data the
        ' grid uses.
        Dim dt As New DataTable
        Dim sb As New System.Text.StringBuilder
        Try
            dt = objTimesheetPeriodTypes.GetTimesheetPeriodTypeDataTable(True, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", strFieldWithoutId, strJoin)
        Catch oException As Exception
            Session("ses_objException") = oException
            Response.Redirect("ErrorPage.aspx")

        End Try
        ' Every field, including the last, is followed by a comma, and each line ends with CRLF.
        ' Row values are written in double quotes, with any quote inside them doubled.
        For k As Integer = 0 To dt.Columns.Count - 1
            ' Header names are written without quotes, unlike the row values.
            sb.Append(dt.Columns(k).ColumnName + ",")
        Next
        sb.Append(vbCrLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                ' For example, a value He said "hi" is written as "He said ""hi""", with its
                ' closing comma.
                sb.Append("""" & dt.Rows(i)(k).ToString.Replace("""", """""") & """,")
            Next
            sb.Append(vbCrLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        ' Flushing and ending the response sends only the CSV text, with none of the page markup
        ' after it.
        Response.[End]()
    End Sub

End Class
