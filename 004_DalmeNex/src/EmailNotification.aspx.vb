Imports TTS
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports TTS.Utilities
Imports System.Text.RegularExpressions

''' <summary>
''' Lists email notifications in a grid and lets the user add, rename and delete them by name,
''' export the list, and tick which notifications are assigned to the current employee's account.
''' The grid is bound on the first request only; after that, the event handlers rebind it. The
''' record being edited is tracked across postbacks in ViewState("IDExpr").
''' </summary>
Public Class EmailNotification
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced on every request in Page_Load by the preferences stored for the employee's account;
    ''' only its page size is read here.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess

    ''' <summary>
    ''' Holds the record being edited. SetValue fills it from the selected row, GetValuse copies the
    ''' form into it, and SaveValues replaces it with what Save returns. As a page field, it starts
    ''' fresh on each request.
    ''' </summary>
    Dim objEmailNotification As New TTS.EmailNotification
    Dim objEmailNotifications As New EmailNotifications
    ''' <summary>
    ''' Last table loaded from the data layer; DataGrid and both BindGrid overloads overwrite it on
    ''' every call.
    ''' </summary>
    Dim dt As New DataTable

    ''' <summary>
    ''' Keeps the id column next to Name, so grid rows carry the key that selection, update, delete
    ''' and assignment read back.
    ''' </summary>
    Dim strField As String() = {"tblEmailNotification.EmailNotificationId", "tblEmailNotification.Name"}

    ''' <summary>
    ''' Used by the four exports, so downloaded files contain only the Name column.
    ''' </summary>
    Dim strFieldWithoutId As String() = {"tblEmailNotification.Name"}
    Dim strJoin As String() = {}

    ''' <summary>
    ''' Scratch objects for UpdateEmialNotification, reused row by row. imgDelete_Click declares its
    ''' own local collection with the same name, which hides this field there.
    ''' </summary>
    Dim objEmailNotificationAccount As New EmailNotificationAccount
    Dim objEmailNotificationAccounts As New EmailNotificationAccounts
    Dim colEmailNotificationAccounts As New ArrayList

    ''' <summary>
    ''' LoadTag, the script registration and the preference lookup run on every request, including
    ''' postbacks. The grid is bound and the navigation set up only on the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The remaining lines dereference session objects, so a request without a session is sent
        ' to the login page before reaching them.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.[End]()
        End If
        ' The employee object is called late-bound. Without the EditMasterTable role, the Add
        ' button is both hidden and disabled.
        If Not (Session("ses_objEmployee").IsEmployeeHaveRole(TTS.Utilities.Role.EditMasterTable)) Then
            btnAdd.Visible = False
            btnAdd.Enabled = False
        End If

        LoadTag()

        ' Registered on every request, so the responsive table setup runs again after partial
        ' postbacks as well.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        If Not (IsPostBack) Then
            ' Set only once; later page changes go through Grd_PageIndexChanging.
            Grd.PageSize = GeneralPreferences.PageSize.Size 'Page Size

            Dim tagNavigation As NavigationTag = Page.FindControl("tagNavigation")
            tagNavigation.AddLink("Email Notification", "EmailNotification.aspx")

            Dim tagMenu As MenuTag = Page.FindControl("tagMenu")
            tagMenu.strMenuId = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
            tagMenu.strMenuItem = "Email Setup"
            tagMenu.strMenuSub = "Email Notification"

            DataGrid()
        End If
        ' Hidden at the start of every request. btnUpdateAssign_Click runs after Load and turns it
        ' back on, so the label shows only on the postback that saved assignments.
        lblAssign.Visible = False
    End Sub

    ''' <summary>
    ''' Sets the headers of the page's user controls, found by ID. If a control is missing,
    ''' FindControl yields Nothing and the next line throws.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()

        Dim tagHeader As HeaderTag = Page.FindControl("tagHeader")
        tagHeader.strHeader = "Email Notifications"

        Dim tagFormA As FormTagA = Page.FindControl("tagFormA")
        tagFormA.strHeader = "Email Notification"

        Dim tagFormC As FormTagC = Page.FindControl("tagFormC")
        tagFormC.strHeader = "Email Notifications"

    End Sub

    ''' <summary>
    ''' Loads the full, unfiltered list and binds it unsorted, so any active search or stored sort
    ''' is not shown after a save, update or delete. A load failure stores the exception in the
    ''' session and redirects to the error page, which ends the request before binding.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objEmailNotifications.GetEmailNotificationDataTable(, , strField)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Grd.DataSource = dt
        Grd.DataBind()

        CheckForRole()

        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Email Notification found)"
        End If
    End Sub

    ''' <summary>
    ''' Only ever makes columns visible and never hides them, so their default visibility comes from
    ''' the markup. Columns are chosen by index, so reordering grid columns changes which ones this
    ''' reveals.
    ''' </summary>
    Public Sub CheckForRole()
        If Session("ses_objEmployee").IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845") Then
            Grd.Columns(0).Visible = True
            Grd.Columns(2).Visible = True
            Grd.Columns(3).Visible = True
            Grd.Columns(4).Visible = True
        End If
    End Sub

    ''' <summary>
    ''' GridView paging needs PageIndex set and the data rebound by hand. The parameterless BindGrid
    ''' keeps the stored sort but drops any search filter, which is why the search box is cleared
    ''' too.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        Call CheckForRole()
        Call ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Loads the chosen record into the form and stores its key in ViewState("IDExpr").
    ''' imgupdate_Click, imgDelete_Click and GetValuse read that key later to know which record to
    ''' act on.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(sender As Object, e As GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Flips the direction when the same column is clicked again and starts at ascending for a new
    ''' column. Example: clicking Name gives " ASC", clicking Name again gives " DESC", then
    ''' clicking another column gives " ASC". The leading space matters because BindGrid joins this
    ''' value directly onto the column name.
    ''' </summary>
    Private Sub Grd_Sorting(sender As Object, e As GridViewSortEventArgs) Handles Grd.Sorting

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

        Call CheckForRole()
        Call ClearValue()
        txtSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Reloads the whole table on each call and applies the stored sort, if there is one, through a
    ''' new DataView. Otherwise it returns the table's default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objEmailNotifications.GetEmailNotificationDataTable(, , strField)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView()
            dv.Table = dt
            ' For example, sortExpr "Name" with sortExprType " DESC" gives the sort string "Name
            ' DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView

        End If
        Return dv
    End Function

    ''' <summary>
    ''' Returns the full table filtered by a substring match on Name. The sort is left empty, so
    ''' search results ignore any stored sort order.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objEmailNotifications.GetEmailNotificationDataTable(, , strField)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView()
        dv.Table = dt
        dv.Sort = String.Empty
        Dim intTemp As Integer
        Dim strTemp As String = strSearch
        Dim regex As New Regex("[^0-9]")
        strTemp = regex.Replace(strTemp, "")
        Int32.TryParse(strTemp, intTemp)

        ' Escapes the search text for the DataView filter syntax. The wildcards *, % and brackets
        ' are wrapped in brackets so they match literally, and a single quote is doubled so the
        ' string literal stays closed. Example: "50%" becomes "Name LIKE '%50[%]%'", and "it's"
        ' becomes "it''s".
        Dim strFilter As New StringBuilder()
        For Each ch As Char In strSearch
            If ch = "*"c OrElse ch = "%"c OrElse ch = "["c OrElse ch = "]"c Then
                strFilter.Append("[").Append(ch).Append("]")
            ElseIf ch = "'"c Then
                strFilter.Append("''")
            Else
                strFilter.Append(ch)
            End If
        Next

        dv.RowFilter = "Name LIKE '%" + strFilter.ToString() + "%'"

        Return dv
    End Function

    ''' <summary>
    ''' Puts the form into new-record mode. Clearing IDExpr means the next GetValuse sets no id.
    ''' Whether the edit panel stays open is left to the caller.
    ''' </summary>
    Private Sub ClearValue()
        txtName.Text = ""
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Switches the form to edit mode for the given key. The name in the delete confirmation is
    ''' passed through JavaScriptStringEncode, so quotes in a name cannot end the script string
    ''' early; "A's" is written as "A\'s".
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objEmailNotification = objEmailNotifications.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        txtName.Text = objEmailNotification.Name.ToString()
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete EmailNotification named " & HttpUtility.JavaScriptStringEncode(objEmailNotification.Name) & " ?')"
    End Sub

    ''' <summary>
    ''' A non-empty box gives a filtered, unsorted list; an empty box gives the full list with the
    ''' stored sort. Paging and sorting clear the box, so a search lasts only until the next page
    ''' change or sort.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()

        If strSearch.Length > 0 Then

            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        Call CheckForRole()
        Call ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("Dashboard.aspx")
    End Sub

    ''' <summary>
    ''' Reloads the stored record first, so fields not on the form keep their saved values and only
    ''' Name is overwritten. ClearValue must come after SaveValues, because it erases the IDExpr and
    ''' txtName values that GetValuse reads.
    ''' </summary>
    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objEmailNotification = objEmailNotifications.GetById(ViewState("IDExpr").ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            Call GetValuse(True)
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
    ''' Deletes the notification, then fetches its account mappings for the current employee's
    ''' account only and deletes each one. Mappings belonging to other accounts are not touched
    ''' here.
    ''' </summary>
    Private Sub imgDelete_Click(sender As Object, e As EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then

            Dim colEmailNotificationAccounts As New ArrayList

            Try
                objEmailNotifications.DeleteEmailNotification(ViewState("IDExpr").ToString)
                colEmailNotificationAccounts = objEmailNotificationAccounts.GetEmailNotificationAccounts(True, , ViewState("IDExpr").ToString, Session("ses_objEmployee").AccountId.ToString)
                For Each objEmailNotificationAccount In colEmailNotificationAccounts
                    objEmailNotificationAccounts.DeleteEmailNotificationAccount(objEmailNotificationAccount.EmailNotificationAccountId.ToString)
                Next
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
    ''' After Add, IDExpr is Nothing, so GetValuse leaves the id unset and the save creates a
    ''' record. The panel is then closed.
    ''' </summary>
    Private Sub imgSave_Click(sender As Object, e As EventArgs) Handles imgSave.Click
        Call GetValuse()
        Call SaveValues()

        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Same as imgSave_Click, but the edit panel stays open so another name can be entered straight
    ''' away.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        Call GetValuse()
        Call SaveValues()

        ClearValue()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the key from ViewState when a record is being edited, then the name from the text
    ''' box. bEdit is not read.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If ViewState("IDExpr") IsNot Nothing Then
            objEmailNotification.EmailNotificationId = New Guid(ViewState("IDExpr").ToString)
        End If

        objEmailNotification.Name = txtName.Text.ToString()

    End Sub

    ''' <summary>
    ''' Only TSException is caught and sent to the error page; other exceptions propagate. The
    ''' returned object replaces the edited one.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objEmailNotification = objEmailNotifications.Save(objEmailNotification, True, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Parses the selected item's value as a Guid; a value not in GUID format makes New Guid throw.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        End If
    End Function

    ''' <summary>
    ''' Renders a freshly built DataGrid, not the page's Grd, as HTML and sends it with a Word
    ''' content type and a .doc name. Response.End stops the page lifecycle, so the page's own
    ''' markup is not appended to the file.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim response1 As HttpResponse = System.Web.HttpContext.Current.Response

        response1.Clear()
        response1.Charset = ""
        response1.ContentType = "application/vnd.ms-word "
        response1.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dg As New System.Web.UI.WebControls.DataGrid

                Try
                    dg.DataSource = objEmailNotifications.GetEmailNotificationDataTable(, , strFieldWithoutId)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response1.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)
                response1.Write(sw.ToString())
                response1.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same approach as the Word export: the HTML table is sent with an Excel content type and an
    ''' .xls name.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim response1 As HttpResponse = System.Web.HttpContext.Current.Response

        response1.Clear()
        response1.Charset = ""
        response1.ContentType = "application/vnd.ms-excel"
        response1.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dg As New System.Web.UI.WebControls.DataGrid
                Try
                    dg.DataSource = objEmailNotifications.GetEmailNotificationDataTable(, , strFieldWithoutId)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response1.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)
                response1.Write(sw.ToString())
                response1.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the names as an HTML table, then has iTextSharp's HTMLWorker lay it out on A4 with
    ''' 10-point left, right and top margins and no bottom margin.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim response1 As HttpResponse = System.Web.HttpContext.Current.Response

        response1.Clear()
        response1.Charset = ""
        response1.ContentType = "application/pdf"
        response1.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter
            Using hw As New HtmlTextWriter(sw)

                Dim dg As New System.Web.UI.WebControls.DataGrid
                Try
                    dg.DataSource = objEmailNotifications.GetEmailNotificationDataTable(, , strFieldWithoutId)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    response1.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)

                ' The writer is attached to the response stream before Open, so the PDF is written
                ' straight into the response. Close completes the document before Flush and End
                ' send it.
                PdfWriter.GetInstance(pdfDoc, response1.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                response1.Flush()
                response1.[End]()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes a header row and then one line per row. Every field is quoted through CsvField and
    ''' followed by a comma, so each line ends in a comma before CRLF. Example: column Name with one
    ''' row Alpha gives "Name", then "Alpha", each on its own line with a trailing comma.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dtDataTable As New DataTable
        Dim sOutputStringBuilder As New StringBuilder()
        Try
            dtDataTable = objEmailNotifications.GetEmailNotificationDataTable(, , strFieldWithoutId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        For i = 0 To dtDataTable.Columns.Count - 1
            sOutputStringBuilder.Append(CsvField(dtDataTable.Columns(i).ColumnName) + ",")
        Next
        sOutputStringBuilder.Append(vbCr & vbLf)
        For row = 0 To dtDataTable.Rows.Count - 1
            For col = 0 To dtDataTable.Columns.Count - 1
                sOutputStringBuilder.Append(CsvField(dtDataTable.Rows(row)(col).ToString()) + ",")
            Next
            sOutputStringBuilder.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sOutputStringBuilder.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Wraps the value in double quotes and doubles any inner quote, so commas and line breaks stay
    ''' inside one field. Example: He said "hi" becomes "He said ""hi""".
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        Return """" & strValue.Replace("""", """""") & """"
    End Function

    Private Sub btnUpdateAssign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateAssign.Click
        Call UpdateEmialNotification()
        lblAssign.Visible = True
    End Sub

    ''' <summary>
    ''' True when at least one mapping exists between the given notification and the current
    ''' employee's account. Despite its name, the parameter is a Guid.
    ''' </summary>
    Public Function IsMappedWithEmailNotification(ByVal strFileIdToSearch As Guid) As Boolean
        If objEmailNotificationAccounts.GetEmailNotificationAccounts(True, , strFileIdToSearch.ToString, Session("ses_objEmployee").AccountId.ToString).Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Walks only the rows on the grid's current page, reading each row's key from a label and its
    ''' checkbox. A mapped row that is unchecked gets its status changed through SetStatusGUID. A
    ''' checked row reuses the first existing mapping, or a new one, and saves it for the current
    ''' account. An unchecked row with no mapping is left as is. The Boolean default of Nothing is
    ''' False, so the redirect happens only when a caller passes True.
    ''' </summary>
    Private Sub UpdateEmialNotification(Optional ByVal bIsRedirect As Boolean = Nothing)
        Dim sIndex As Integer = Nothing
        Dim strEmailNotificationId As String = ""
        Dim bIsSelected As Boolean = Nothing

        For sIndex = 0 To Grd.Rows.Count - 1
            strEmailNotificationId = CType(Grd.Rows(sIndex).FindControl("lblEmailNotificationId"), Label).Text

            Try
                colEmailNotificationAccounts = objEmailNotificationAccounts.GetEmailNotificationAccounts(True, , strEmailNotificationId, Session("ses_objEmployee").AccountId.ToString)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            bIsSelected = CType(Grd.Rows(sIndex).FindControl("chkEmailNotification"), CheckBox).Checked

            If colEmailNotificationAccounts.Count > 0 Then
                objEmailNotificationAccount = colEmailNotificationAccounts.Item(0)
            Else
                objEmailNotificationAccount = New EmailNotificationAccount
            End If

            ' And evaluates both sides. Because the Else branch already picked the mapping object,
            ' a checked row updates an existing mapping rather than adding a second one.
            If colEmailNotificationAccounts.Count > 0 And bIsSelected = False Then
                objEmailNotificationAccount = objEmailNotificationAccounts.SetStatusGUID(objEmailNotificationAccount.EmailNotificationAccountId.ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            ElseIf bIsSelected = True Then
                objEmailNotificationAccount.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString) : objEmailNotificationAccount.EmailNotificationId = New Guid(strEmailNotificationId)
                Try
                    objEmailNotificationAccounts.Save(objEmailNotificationAccount, False, True)
                Catch ex As TSException
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            End If
        Next
        If bIsRedirect = True Then
            Response.Redirect("Role.aspx")
        End If
    End Sub

End Class
