Imports TTS

Imports System.IO

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.DataTable

Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Partial Class AccountExpenseDetailAttachment
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced in Page_Load by the preferences loaded for the session's account; only its PageSize
    ''' is read, and only on the first load, to set the grid page size.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess

    ''' <summary>
    ''' Working attachment record shared by the handlers. SetValue, imgupdate_Click and
    ''' imgDelete_Click load it, GetValuse fills it from the form, and SaveValues, SaveFile and
    ''' GetAttachmentFilePath read it, so within one request it must be loaded or filled before it
    ''' is saved or its file path is built.
    ''' </summary>
    Dim objAccountExpenseDetailAttachment As New TTS.AccountExpenseDetailAttachment
    Dim objAccountExpenseDetailAttachments As New AccountExpenseDetailAttachments
    ''' <summary>
    ''' Passed to TTS.Utilities.GetStatus when the status radio list is built; nothing on this page
    ''' changes it from True.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True


    ''' <summary>
    ''' Parent expense detail loaded in Page_Load. Its AccountId gates access, its AccountExpenseId
    ''' feeds the breadcrumb and back button, and its ExpenseEntryDate feeds the headers.
    ''' </summary>
    Dim objAccountExpenseDetail As New TTS.AccountExpenseDetail
    Dim objAccountExpenseDetails As New AccountExpenseDetails

    ''' <summary>
    ''' Refilled by DataGrid and by both BindGrid overloads; the CSV export declares its own local
    ''' table instead.
    ''' </summary>
    Dim dt As New DataTable
    Dim strAccountExpenseDetailId As String = ""
    ''' <summary>
    ''' Columns for the on-screen grid, including the AccountExpenseDetailAttachmentId key. The
    ''' StatusName alias is the column name that the search filter in BindGrid(strSearch) matches
    ''' on.
    ''' </summary>
    Dim strField() As String = New String() {"tblAccountExpenseDetailAttachment.AccountExpenseDetailAttachmentId",
                                    "tblAccountExpenseDetailAttachment.ID",
                                    "tblAccountExpenseDetailAttachment.FileName",
                                    "tblAccountExpenseDetailAttachment.Comments",
                                    "tblStatus.Name as StatusName"
                                    }
    ''' <summary>
    ''' Same columns without the guid key, used by the Word, Excel, PDF and CSV exports so exported
    ''' files show no internal id.
    ''' </summary>
    Dim strFieldWithoutId() As String = New String() {
                                   "tblAccountExpenseDetailAttachment.ID",
                                   "tblAccountExpenseDetailAttachment.FileName",
                                   "tblAccountExpenseDetailAttachment.Comments",
                                   "tblStatus.Name as StatusName"
                                    }
    ''' <summary>
    ''' The left outer join keeps attachments whose StatusId has no matching status row; for those
    ''' rows StatusName is null.
    ''' </summary>
    Dim strJoin() As String = New String() {" LEFT OUTER JOIN tblStatus on tblAccountExpenseDetailAttachment.StatusId = tblStatus.StatusId"}

    ''' <summary>
    ''' Stored files live under the application-data folder of the account the process runs as.
    ''' SaveFile builds the same path on its own, so the two strings must stay in step.
    ''' </summary>
    Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BraveTra\ExpenseAttachment\"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' No object type in session means nobody is signed in, so the request is sent to the login
        ' page and stopped.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' This detail id scopes every query on the page. It is also turned into a Guid in
        ' GetValuse, so it must be valid guid text.
        strAccountExpenseDetailId = Request.QueryString("AccountExpenseDetailId")  'query string check if all empty

        If strAccountExpenseDetailId Is Nothing OrElse strAccountExpenseDetailId.Length = 0 Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' On failure the exception is kept in session for ErrorPage.aspx; Response.Redirect with
        ' one argument ends the request, so the code below does not run for it.
        Try
            objAccountExpenseDetail = objAccountExpenseDetails.GetById(strAccountExpenseDetailId)
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Ownership check: the detail must belong to the signed-in employee's account, otherwise
        ' the page writes a plain message and stops.
        If objAccountExpenseDetail.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Headers are set on every request, postbacks included, because they are built from the
        ' detail loaded above.
        LoadTag()
        ' Registered on every request so the client-side table setup runs again after each
        ' postback.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)   ' GetById only loads 1 record by Id
        ' Navigation links, menu, grid and status list are built only on the first load; postbacks
        ' rely on the controls' view state.
        If IsPostBack = False Then
            Grd.PageSize = GeneralPreferences.PageSize.Size  'set page size grd

            Dim tagNarigator As UserControl
            tagNarigator = Me.Page.FindControl("tagNavigation")

            Dim ctlNavigation As NavigationTag = tagNarigator
            With ctlNavigation
                ' Breadcrumb: the parent expense entry first, then this page again with the same
                ' detail id.
                .AddLink("My Expense Entry Detail", "AccountExpenseDetail.aspx?AccountExpenseId=" & objAccountExpenseDetail.AccountExpenseId.ToString)
                .AddLink("Attachment", "AccountExpenseDetailAttachment.aspx?AccountExpenseDetailId=" & strAccountExpenseDetailId)
            End With

            Dim tagMenu As UserControl
            tagMenu = Me.Page.FindControl("tagMenu")
            Dim ctlMenu As MenuTag = tagMenu
            ctlMenu.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            ctlMenu.strMenuItem = "My Expense Sheet"
            DataGrid()
            FillStatusRadioList()
        End If
        ' The duplicate-ID warning is hidden at the start of each request; imgupdate_Click shows
        ' it again when the clash recurs.
        LabID.Visible = False
    End Sub

    ''' <summary>
    ''' Puts the parent detail's entry date into the header and into both form tags. Each
    ''' FindControl result is cast straight to its control type, so a missing tag fails with a null
    ''' reference when its header is set.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As UserControl = Page.FindControl("tagStartTags")
        Dim StartTags As StartTags = tagStartTags
        StartTags.SetFilePrivileges()
        Dim tagHeader As UserControl = Page.FindControl("tagHeader")
        Dim HeaderTag As HeaderTag = tagHeader
        HeaderTag.strHeader = objAccountExpenseDetail.ExpenseEntryDate.ToShortDateString & " - Attachments"

        Dim tagFormA As UserControl = Page.FindControl("tagFormA")
        Dim FormTagA As FormTagA = tagFormA
        FormTagA.strHeader = objAccountExpenseDetail.ExpenseEntryDate.ToShortDateString & "  - Attachment"

        Dim tagFormC As UserControl = Page.FindControl("tagFormC")
        Dim FormTagC As FormTagC = tagFormC
        FormTagC.strHeader = objAccountExpenseDetail.ExpenseEntryDate.ToShortDateString & "  - Attachments"
    End Sub

    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList

        Try
            ' Any failure is sent to the error page, so the binding below only runs with a loaded
            ' list.
            arrStatus = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Each item's value is the StatusId text and its label the status Name; SetValuesStatus
        ' and GetValuse depend on this value field.
        Me.radStatus.DataSource = arrStatus
        Me.radStatus.DataValueField = "StatusId"
        Me.radStatus.DataTextField = "Name"
        Me.radStatus.SelectedIndex = 0
        Me.radStatus.DataBind()
    End Sub

    ''' <summary>
    ''' Selects the radio item whose value text equals the given status id. The comparison is an
    ''' exact string match, and if no item matches, the current selection is left as it was.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim iRec As Integer = 0

        For iRec = 0 To Me.radStatus.Items.Count - 1
            If strStatusId = Me.radStatus.Items(iRec).Value Then
                Me.radStatus.SelectedIndex = iRec
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads this detail's attachments for the signed-in account in default order, ignoring any
    ''' stored sort or search, and shows the empty message when there are no rows. It runs on first
    ''' load and after each save or delete.
    ''' </summary>
    Private Sub DataGrid()
        Try
            ' Only the detail id, the account id and the column and join lists narrow this query;
            ' the other arguments are passed as empty strings, zeros and 1/1/1900 dates.
            dt = objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachmentDataTable(True, "", strAccountExpenseDetailId, "", "", 0L, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Attachment found)"
        Else
            lblNoRecordMessage.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' The new page index is set before rebinding. BindGrid() keeps the stored sort but drops any
    ''' search filter, so the search box is emptied to match what is shown.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ' Paging drops the selected row and resets the edit form to add mode.
        ClearValue()

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The row's data key goes into ViewState IDExpr, which is what puts update, delete and
    ''' GetValuse into edit mode on later postbacks.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the same column flips the direction, while a new column starts ascending. For
    ''' example, FileName gives "FileName ASC", FileName again gives "FileName DESC", and then
    ''' Comments gives "Comments ASC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
        If (ViewState("sortExpr") = e.SortExpression) Then
            If Not (ViewState("sortExprType") Is Nothing) Then
                If (ViewState("sortExprType") = " DESC") Then
                    ViewState("sortExprType") = " ASC"
                ElseIf (ViewState("sortExprType") = " ASC") Then
                    ViewState("sortExprType") = " DESC"
                End If
            End If
        Else
            ' The direction values keep a leading space so BindGrid can append them straight after
            ' the column name.
            ViewState("sortExprType") = " ASC"
        End If

        ViewState("sortExpr") = e.SortExpression
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()

        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Re-queries the rows and wraps them in a view. With no stored sort the table's default view
    ''' is returned; otherwise a new view sorted by the stored column and direction is returned.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView
        Try
            dt = objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachmentDataTable(True, "", strAccountExpenseDetailId, "", "", 0L, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
        If (ViewState("sortExpr") Is Nothing) Then
            dv = dt.DefaultView
        Else
            dv = New DataView()
            dv.Table = dt
            ' For example, "FileName" & " DESC" gives the sort text "FileName DESC".
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        End If

        Return dv
    End Function

    ''' <summary>
    ''' Re-queries the rows and returns a view filtered by the search text across file name,
    ''' comments and status name, plus an exact ID match on any digits in the text. The sort is
    ''' cleared, so search results ignore the stored column sort.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachmentDataTable(True, "", strAccountExpenseDetailId, "", "", 0L, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
        dv = New DataView()
        dv.Table = dt
        dv.Sort = String.Empty

        Dim str As String = strSearch
        ' Every non-digit is stripped so the digits can be matched against the numeric ID column;
        ' for example, "rec 12a" leaves "12".
        Dim rgx As New Regex("[^0-9]")
        str = rgx.Replace(str, "")
        Dim num As Integer
        Integer.TryParse(str, num)

        ' Escaping for the DataView LIKE syntax: [, ], * and % are wrapped in brackets so they
        ' match literally, and single quotes are doubled. For example, "50%" becomes "50[%]" and
        ' "O'Neil" becomes "O''Neil".
        Dim strFilterSearch As String = Regex.Replace(strSearch, "[\[\]\*%]", "[$0]").Replace("'", "''")
        ' For example, the search "O'Neil 7" gives FileName LIKE '%O''Neil 7%' Or Comments LIKE
        ' '%O''Neil 7%' Or StatusName LIKE '%O''Neil 7%' Or ID in (7). With no digits in the text,
        ' the ID clause is left off.
        dv.RowFilter = "FileName LIKE '%" & strFilterSearch & "%'" & " Or Comments LIKE '%" & strFilterSearch & "%'" & " Or StatusName LIKE '%" & strFilterSearch & "%'" & If(str.Length > 0, " Or ID in (" & str & ")", "")

        Return dv
    End Function

    ''' <summary>
    ''' Returns the form to add mode: it clears the inputs, selects the second status item, drops
    ''' the grid selection and edit key, shows both save buttons and hides delete and update.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtComments.Text = ""
        radStatus.SelectedIndex = 1

        Grd.SelectedIndex = -1
        ' With IDExpr cleared, the next GetValuse call treats the record as new.
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False


    End Sub
    ''' <summary>
    ''' Loads the attachment by its key, copies it into the form and switches the buttons to edit
    ''' mode; a failed load goes to the error page.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objAccountExpenseDetailAttachment = objAccountExpenseDetailAttachments.GetById(strID)
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' An ID of 0 (Nothing for an integer) is shown as an empty box rather than "0".
        txtID.Text = IIf(objAccountExpenseDetailAttachment.ID = Nothing, "", objAccountExpenseDetailAttachment.ID)
        txtComments.Text = objAccountExpenseDetailAttachment.Comments.ToString


        SetValuesStatus(objAccountExpenseDetailAttachment.StatusId.ToString)

        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True

        ' The file name is JavaScript-string-encoded so any quotes in it stay inside the confirm
        ' message's string literal.
        Me.imgDelete.Attributes("onclick") = "javascript:return confirm('Delete AccountExpenseDetailAttachment named " & HttpUtility.JavaScriptStringEncode(objAccountExpenseDetailAttachment.FileName) & " ?')"

    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString

        ' Empty search text falls back to the unfiltered view, which keeps any stored sort.
        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If

        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("AccountExpenseDetail.aspx?AccountExpenseId=" & objAccountExpenseDetail.AccountExpenseId.ToString)
    End Sub

    ''' <summary>
    ''' Writes the upload that afufile_UploadedComplete left in session to disk, named from the
    ''' working record's id and file name. It must therefore run after GetValuse and SaveValues, and
    ''' it writes nothing when no upload is pending.
    ''' </summary>
    Private Sub SaveFile()
        If Session("ses_afufile") Is Nothing = False Then

            Try
                Dim strFolder As String

                ' Same folder as the folder field; it is created the first time a file is saved.
                strFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BraveTra\ExpenseAttachment\"
                Dim folderexists As Boolean
                folderexists = IO.Directory.Exists(strFolder)

                If folderexists = False Then
                    IO.Directory.CreateDirectory(strFolder)
                End If

                Dim Info As New IO.FileInfo(GetAttachmentFilePath())

                ' Any file already stored under this name is removed before the new content is
                ' written.
                If Info.Exists Then  'delete again cause the content may be differen
                    IO.File.Delete(GetAttachmentFilePath())
                End If

                ' The session entry holds the upload control itself, and its SaveAs writes the
                ' posted file to the path.
                Session("ses_afufile").SaveAs(GetAttachmentFilePath())

            Catch exp As Exception
                Session("ses_objException") = exp
                Response.Redirect("ErrorPage.aspx")
            End Try

            ' Cleared after a successful write, so a later save without a new upload does not
            ' write the same file again.
            Session("ses_afufile") = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The guid and the bare file name are joined with no separator. For example, id "abc…" and
    ''' FileName "C:\docs\receipt.pdf" give folder &amp; "abc…receipt.pdf", because Path.GetFileName
    ''' drops the directory part.
    ''' </summary>
    Private Function GetAttachmentFilePath() As String
        Return folder & objAccountExpenseDetailAttachment.AccountExpenseDetailAttachmentId.ToString & IO.Path.GetFileName(objAccountExpenseDetailAttachment.FileName)
    End Function

    Private Sub imgupdate_Click(sender As Object, e As EventArgs) Handles imgupdate.Click

        Dim bExist As Boolean


        ' Acts only in edit mode, that is, when a grid row has been selected.
        If ViewState("IDExpr") Is Nothing = False Then

            Try
                ' The stored record is reloaded so the duplicate check compares against the saved
                ' ID, not the edited one.
                objAccountExpenseDetailAttachment = objAccountExpenseDetailAttachments.GetById(ViewState("IDExpr").ToString)
            Catch exp As Exception
                Session("ses_objException") = exp
                Response.Redirect("ErrorPage.aspx")
            End Try


            ' The lookup runs only when the ID box differs from the stored ID. For example, stored
            ' 3 and typed 5 trigger a search for another attachment with ID 5 under this detail
            ' and account, and any hit sets bExist. txtID must hold an integer for CInt.
            bExist = objAccountExpenseDetailAttachment.ID <> CInt(txtID.Text) AndAlso objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachments(True, "", strAccountExpenseDetailId, "", "", 0L, CInt(txtID.Text), "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString).Count > 0

            If bExist = True Then
                LabID.Visible = True
            Else
                ' GetValuse decides between edit and new from ViewState IDExpr, which is set here,
                ' and applies any status change before the save.
                GetValuse(True)  'parameter used so routine can use this routine for edit and add action

                SaveValues()
                ' SaveFile writes to disk only if a new file was uploaded, so an edit without one
                ' keeps the existing file.
                SaveFile()
                ClearValue()
                upAddIn.Visible = False

                DataGrid()
                Grd.Focus()
            End If

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Starts a new entry in add mode with its ID set one above the number IDCheck returns for this
    ''' account and detail; for example, 4 gives 5.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ClearValue()

        Dim NewID As Integer
        NewID = objAccountExpenseDetailAttachments.IDCheck(Session("ses_objEmployee").AccountId.ToString, strAccountExpenseDetailId) + 1
        txtID.Text = NewID.ToString
        upAddIn.Visible = True
    End Sub

    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click

        If ViewState("IDExpr") Is Nothing = False Then

            Try
                ' Removal works by a status change: SetStatusGUID returns the record with the
                ' deleted status, which is then saved through the same path as any edit.
                objAccountExpenseDetailAttachment = objAccountExpenseDetailAttachments.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")   'Deleted Status

            Catch exp As Exception
                Session("ses_objException") = exp
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()

            ' The path is built from the record returned above, so its id and file name decide
            ' which stored file is removed.
            Dim Info As New IO.FileInfo(GetAttachmentFilePath())

            If Info.Exists Then
                IO.File.Delete(GetAttachmentFilePath())
            End If

            ClearValue()
            upAddIn.Visible = False

            DataGrid()
            Grd.Focus()
        End If

    End Sub

    ''' <summary>
    ''' A new attachment needs a finished upload: ses_imgSize is set only by
    ''' afufile_UploadedComplete, and without it the file warning is shown and nothing is saved.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click

        If Session("ses_imgSize") Is Nothing = False Then

            GetValuse(False)  'parameter used so routine can use this routine for edit and add action
            SaveValues()
            SaveFile()
            ClearValue()
            upAddIn.Visible = False

            DataGrid()
            Grd.Focus()
        Else
            LabFile.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Same as imgSave_Click, except the form stays open and is pre-filled with the next ID for a
    ''' further entry; the grid is refreshed underneath.
    ''' </summary>
    Private Sub btnSaveMore_Click(sender As Object, e As EventArgs) Handles btnSaveMore.Click
        If Session("ses_imgSize") Is Nothing = False Then

            GetValuse(False)  'parameter used so routine can use this routine for edit and add action
            SaveValues()
            SaveFile()
            ClearValue()

            Dim NewID As Integer
            NewID = objAccountExpenseDetailAttachments.IDCheck(Session("ses_objEmployee").AccountId.ToString, strAccountExpenseDetailId) + 1
            txtID.Text = NewID.ToString
            DataGrid()
        Else
            LabFile.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the form into the working record. With IDExpr set it updates status and modifier
    ''' fields; otherwise it sets the creation fields. Account, detail, ID and comments are set in
    ''' both cases, and file details only when an upload is pending.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)

        If ViewState("IDExpr") Is Nothing = False Then
            objAccountExpenseDetailAttachment.AccountExpenseDetailAttachmentId = New Guid(ViewState("IDExpr").ToString)

            ' A status change goes through SetStatusGUID, which replaces the working record with
            ' its return value, so every field set below lands on that returned object.
            If objAccountExpenseDetailAttachment.StatusId <> New Guid(Me.radStatus.SelectedItem.Value) Then
                objAccountExpenseDetailAttachment = objAccountExpenseDetailAttachments.SetStatusGUID(ViewState("IDExpr").ToString, Me.radStatus.SelectedItem.Value)
            End If

            ' The time is converted to the employee's time zone id; FindSystemTimeZoneById throws
            ' if that id is not known to the system.
            objAccountExpenseDetailAttachment.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objAccountExpenseDetailAttachment.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)  'ses_objEmployee=session varibale set when login

        Else
            'new record, set created by date and created by user
            objAccountExpenseDetailAttachment.StatusId = New Guid(Me.radStatus.SelectedItem.Value)
            objAccountExpenseDetailAttachment.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objAccountExpenseDetailAttachment.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)  'ses_objEmployee=session varibale set when login
            objAccountExpenseDetailAttachment.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

        End If

        objAccountExpenseDetailAttachment.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objAccountExpenseDetailAttachment.AccountExpenseDetailId = New Guid(strAccountExpenseDetailId)

        ' An empty ID box is stored as 0; other text is converted to the integer property
        ' implicitly.
        objAccountExpenseDetailAttachment.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objAccountExpenseDetailAttachment.Comments = txtComments.Text.ToString
        ' ses_imgSize is cleared here, while ses_afufile is kept until SaveFile has written the
        ' file.
        If Session("ses_imgSize") Is Nothing = False Then
            ' Data is set to a fixed two-byte array; the uploaded content itself goes to disk
            ' through SaveFile.
            objAccountExpenseDetailAttachment.Data = New Byte() {18, 255}
            ' GetFileName keeps only the name part, dropping any client-side path sent with the
            ' upload.
            objAccountExpenseDetailAttachment.FileName = IO.Path.GetFileName(CStr(Session("ses_afufile").FileName))
            objAccountExpenseDetailAttachment.ContentType = Session("ses_afufile").ContentType
            objAccountExpenseDetailAttachment.Size = Session("ses_imgSize")
            Session("ses_imgSize") = Nothing
        End If


    End Sub

    Private Sub SaveValues()
        Try
            ' Only TSException is routed to the error page; any other exception type propagates
            ' from here.
            objAccountExpenseDetailAttachments.Save(objAccountExpenseDetailAttachment, True, True)
        Catch exp As TSException
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing, which for a Guid is Guid.Empty, when the list has no items.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            Return New Guid(dd.SelectedItem.Value)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Renders the export columns through a temporary DataGrid into HTML and sends that HTML with a
    ''' Word content type and a .doc download name; resp.End stops the normal page output after it.
    ''' </summary>
    Private Sub btnWord_Click(sender As Object, e As ImageClickEventArgs) Handles btnWord.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/vnd.ms-word "
        resp.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)


                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachmentDataTable(True, "", strAccountExpenseDetailId, "", "", 0L, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch exp As Exception
                    Session("ses_objException") = exp
                    resp.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)

                resp.Write(sw.ToString())
                resp.End()
            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Sends the same rendered HTML table as the Word export, labelled as an Excel .xls download.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As ImageClickEventArgs) Handles btnExcel.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/vnd.ms-excel"
        resp.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")


        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)


                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachmentDataTable(True, "", strAccountExpenseDetailId, "", "", 0L, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch exp As Exception
                    Session("ses_objException") = exp
                    resp.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)

                resp.Write(sw.ToString())
                resp.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Renders the grid to HTML as in the other exports, then iTextSharp's HTMLWorker parses it
    ''' into an A4 document written straight to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As ImageClickEventArgs) Handles btnPDF.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/pdf"
        resp.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)

                Dim dg As New DataGrid
                Try
                    dg.DataSource = objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachmentDataTable(True, "", strAccountExpenseDetailId, "", "", 0L, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch exp As Exception
                    Session("ses_objException") = exp
                    resp.Redirect("ErrorPage.aspx")
                End Try

                dg.DataBind()
                dg.RenderControl(hw)


                Dim sr As New StringReader(sw.ToString())
                ' Margins are left 10, right 10, top 10 and bottom 0.
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                PdfWriter.GetInstance(pdfDoc, resp.OutputStream)
                ' The document must be open before parsing, and Close flushes the PDF to the
                ' response before it ends.
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()

                resp.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Writes a header line of column names, then one line per row with every field quoted by
    ''' CsvValue. Each line ends with a trailing comma before CR LF; for example, the header is
    ''' "ID,FileName,Comments,StatusName,".
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()

        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New DataTable
        Try
            dt = objAccountExpenseDetailAttachments.GetAccountExpenseDetailAttachmentDataTable(True, "", strAccountExpenseDetailId, "", "", 0L, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        'each column's ColumnName is displayed
        Dim strValue As New System.Text.StringBuilder

        For i = 0 To dt.Columns.Count - 1
            ' Header names are written unquoted, unlike the row values.
            strValue.Append(dt.Columns(i).ColumnName & ",")
        Next
        strValue.Append(vbCr & vbLf)

        For rowNumber = 0 To dt.Rows.Count - 1
            For ColNum = 0 To dt.Columns.Count - 1
                strValue.Append(CsvValue(dt.Rows(rowNumber)(ColNum).ToString) & ",")
            Next
            strValue.Append(vbCr & vbLf)
        Next

        Response.Output.Write(strValue.ToString())
        Response.Flush()
        Response.End()

    End Sub

    ''' <summary>
    ''' Quotes the value and doubles any inner quotes; for example, He said "hi" becomes "He said
    ''' ""hi""".
    ''' </summary>
    Private Function CsvValue(ByVal strValue As String) As String
        Return """" & strValue.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' The size and the upload control are handed to the save handlers through session: ses_imgSize
    ''' enables a save and fills Size, and ses_afufile supplies the name, content type and file to
    ''' write.
    ''' </summary>
    Private Sub afufile_UploadedComplete(sender As Object, e As AjaxControlToolkit.AsyncFileUploadEventArgs) Handles afufile.UploadedComplete
        If afufile.HasFile Then
            Dim size As Long
            Dim stream As Stream = afufile.PostedFile.InputStream
            size = stream.Length
            Session("ses_imgSize") = size  'load separate size session cause with stream.length data does not fit in image
            Session("ses_afufile") = Me.afufile

        End If
    End Sub

    ''' <summary>
    ''' Builds the download link from the page's detail id, plus a FileName parameter made of the
    ''' guid argument's text joined to the file name and URL-encoded, the same id-plus-name form
    ''' GetAttachmentFilePath uses on disk.
    ''' </summary>
    Public Function GetFileURL(ByVal gudAccountExpenseDetailId As Guid, ByVal strFileName As String) As String

        Return "AccountExpenseDetailAttachmentDownload.aspx?AccountExpenseDetailId=" & strAccountExpenseDetailId & "&FileName=" & HttpUtility.UrlEncode(gudAccountExpenseDetailId.ToString & strFileName)

    End Function

End Class
