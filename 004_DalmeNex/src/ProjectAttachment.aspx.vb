Imports System.Data
Imports TTS
Imports System.Web.UI.WebControls
Imports Encryption.Rijndael
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

''' <summary>
''' Page that lists the attachments of one project, lets the user add, edit and retire them, and
''' stores each uploaded file on disk under the name ProjectAttachmentId &amp; FileName. Every grid
''' refresh, search and export queries the data layer again rather than reusing a cached table.
''' Field values carry state between requests: ViewState holds the selected key and the sort, and
''' Session holds the pending upload.
''' </summary>
Public Class ProjectAttachment
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The plural object loads the account's preferences in Page_Load, and this instance then holds
    ''' the result; only its PageSize is read here.
    ''' </summary>
    Dim GeneralPreferences As New GeneralPreferences()
    Dim GeneralPreferencess As New GeneralPreferencess()
    Dim objProjectAttachment As New TTS.ProjectAttachment
    Dim objProjectAttachments As New TTS.ProjectAttachments
    ''' <summary>
    ''' Passed unchanged to GetStatus when the status radio list is filled; no code in this page
    ''' assigns it, so it stays True.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim objProject As New TTS.Project
    Dim objProjects As New TTS.Projects
    Dim dt As New DataTable
    Dim strProjectId As String = ""
    ''' <summary>
    ''' Column list for the on-screen grid. It includes ProjectAttachmentId because the selected
    ''' row's key, the download link and the file path on disk all depend on that guid.
    ''' </summary>
    Dim strField() As String = {"tblProjectAttachment.ProjectAttachmentId", "tblProjectAttachment.ID", "tblProjectAttachment.FileName", "tblProjectAttachment.Comments", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Column list for the Word, Excel, PDF and CSV exports, the same as strField but without the
    ''' ProjectAttachmentId guid column.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblProjectAttachment.ID", "tblProjectAttachment.FileName", "tblProjectAttachment.Comments", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' LEFT OUTER JOIN keeps attachments whose StatusId has no match in tblStatus; for those rows
    ''' StatusName comes back null rather than the row being dropped.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblProjectAttachment.StatusId = tblStatus.StatusId"}
    Dim strSource As String = ""
    ''' <summary>
    ''' Stored files are named by joining this folder, the attachment guid and the file name with no
    ''' separator, for example folder &amp; "&lt;guid&gt;" &amp; "plan.pdf"; SaveFile,
    ''' imgDelete_Click and GetFileURL all build this same name.
    ''' </summary>
    Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BraveTra\ProjectAttachment\"

    ''' <summary>
    ''' The order of checks matters: login session, then the ProjectId query value, then loading the
    ''' project, then the account match. LoadTag reads objProject.ProjectName, so it must run after
    ''' the project is loaded. The grid and status list are bound only on the first GET; later
    ''' postbacks rely on view state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strProjectId = Request.QueryString("ProjectId")
        If String.IsNullOrEmpty(strProjectId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        Try
            objProject = objProjects.GetById(strProjectId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Refuses access when the project belongs to a different account than the logged-in
        ' employee, so a ProjectId edited in the URL cannot expose another account's attachments.
        If objProject.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        strSource = Request.QueryString("Source")
        LoadTag()
        ' Registered on every request, including partial postbacks, so the client-side table setup
        ' runs again after each grid refresh.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)
        If Not IsPostBack Then
            ' The page size is applied only on the first load; on later postbacks the grid keeps
            ' it through view state.
            Grd.PageSize = GeneralPreferences.PageSize().Size
            Dim navTag As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With navTag
                ' In VB a String compared with Nothing also matches "", so an absent or empty
                ' Source value gives the Project breadcrumb, and any other value gives My Project.
                If strSource = Nothing Then
                    .AddLink("Project", "Project.aspx")
                Else
                    .AddLink(" My Project", "EmployeeProject.aspx")
                End If
                .AddLink("Project Attachment", "ProjectAttachment.aspx?ProjectId=" & strProjectId)
            End With
            Dim tagMenuCtrl As UserControl = CType(Page.FindControl("tagMenu"), UserControl)
            Dim tagMenu As MenuTag = CType(tagMenuCtrl, MenuTag)
            tagMenu.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
            tagMenu.strMenuItem = "Project"
            DataGrid()
            FillStatusRadioList()
        End If
        ' Both labels are hidden at the start of every request. LabID is never shown in this page,
        ' and imgSave_Click shows LabFile only when a save is tried with no upload pending.
        LabID.Visible = False
        LabFile.Visible = False
    End Sub

    Private Sub LoadTag()
        Dim tagStartTagsCtrl As UserControl = CType(Page.FindControl("tagStartTags"), UserControl)
        Dim tagStartTags As StartTags = CType(tagStartTagsCtrl, StartTags)
        tagStartTags.SetFilePrivileges()

        Dim tagHeaderCtrl As UserControl = CType(Page.FindControl("tagHeader"), UserControl)
        Dim tagHeader As HeaderTag = CType(tagHeaderCtrl, HeaderTag)
        tagHeader.strHeader = objProject.ProjectName & " - Attachments"

        Dim tagFormACtrl As UserControl = CType(Page.FindControl("tagFormA"), UserControl)
        Dim tagFormA As FormTagA = CType(tagFormACtrl, FormTagA)
        tagFormA.strHeader = objProject.ProjectName & " - Attachment"

        Dim tagFormCCtrl As UserControl = CType(Page.FindControl("tagFormC"), UserControl)
        Dim tagFormC As FormTagC = CType(tagFormCCtrl, FormTagC)
        tagFormC.strHeader = objProject.ProjectName & " - Attachments"
    End Sub

    ''' <summary>
    ''' Fills the status radio list from the shared status list, with StatusId as each item's value.
    ''' ClearValue later moves the selection to the second item.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList()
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
    ''' Linear search for the item whose value equals the given status id. If none matches, the
    ''' current selection is left as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim intCodeCnt As Integer = 0
        For intCodeCnt = 0 To radStatus.Items.Count - 1 Step +1
            If strStatusId = radStatus.Items(intCodeCnt).Value Then
                radStatus.SelectedIndex = intCodeCnt
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Binds the grid with no sort and no search, filtered only by this project and the employee's
    ''' account. It is used after saves, deletes and on first load, and it sets the empty-list
    ''' message when the query returns no rows.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objProjectAttachments.GetProjectAttachmentDataTable(True, "", strProjectId, "", "", 0, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Project Attachment found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Paging rebinds through BindGrid(), so the current sort is kept, but the search box is
    ''' cleared and any search filter is lost. The edit form is reset so it no longer refers to a
    ''' row from the old page.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Loads the chosen record into the form and opens the edit panel. The key saved in
    ''' ViewState("IDExpr") is what later makes GetValuse treat the save as an edit, and it is
    ''' required before update and delete will run.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The sort direction is toggled only when the same column is clicked again. Example: clicking
    ''' FileName gives " ASC", clicking FileName again gives " DESC", then clicking Comments resets
    ''' to " ASC". The direction is stored with a leading space so that concatenating it gives
    ''' "FileName DESC".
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
    ''' Queries the table again and applies the saved sort, if any. When no sort has been chosen
    ''' yet, the table's default view is returned unsorted.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim mydata As New DataView
        Try
            dt = objProjectAttachments.GetProjectAttachmentDataTable(True, "", strProjectId, "", "", 0, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            mydata = New DataView
            mydata.Table = dt
            mydata.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            mydata = dt.DefaultView
        End If
        Return mydata
    End Function

    ''' <summary>
    ''' Search ignores any chosen sort and filters the freshly queried rows on file name, status
    ''' name and comments with a substring match, or on the numeric ID.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim mydata As New DataView
        Try
            dt = objProjectAttachments.GetProjectAttachmentDataTable(True, "", strProjectId, "", "", 0, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        mydata = New DataView
        mydata.Table = dt
        mydata.Sort = String.Empty

        ' Keeps only the digits of the search text for the ID test; for example "ab12c3" becomes
        ' 123. Text with no digits fails TryParse, which leaves searchID at 0, so the filter tests
        ' "ID in (0)".
        Dim searchWithoutSpecificCharacter As String = strSearch
        Dim rgx As New System.Text.RegularExpressions.Regex("[^0-9]")
        searchWithoutSpecificCharacter = rgx.Replace(searchWithoutSpecificCharacter, "")
        Dim searchID As Integer
        Integer.TryParse(searchWithoutSpecificCharacter, searchID)

        ' Doubles single quotes and wraps [, ], * and % in brackets so the DataView LIKE treats
        ' them as literal characters. For example, O'Neil 50% becomes O''Neil 50[%].
        Dim strFilterSearch As String = System.Text.RegularExpressions.Regex.Replace(strSearch.Replace("'", "''"), "[\[\]*%]", "[$0]")
        mydata.RowFilter = "FileName LIKE '%" & strFilterSearch & "%' Or " & _
                            "StatusName LIKE '%" & strFilterSearch & "%' Or " & _
                            "Comments LIKE '%" & strFilterSearch & "%' Or " & _
                            "ID in (" & searchID & ")"
        Return mydata
    End Function

    ''' <summary>
    ''' Returns the form to add mode: it clears the selected key, picks the second status item,
    ''' shows the save buttons and hides update and delete.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtComments.Text = ""
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Fills the form from the stored record and switches it to edit mode; an ID of 0 is shown as
    ''' blank. The delete confirmation embeds the file name through JavaScriptStringEncode, so
    ''' quotes in the name cannot end the script string early.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objProjectAttachment = objProjectAttachments.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        txtID.Text = IIf(objProjectAttachment.ID = 0, "", objProjectAttachment.ID)
        txtComments.Text = objProjectAttachment.Comments.ToString()
        SetValuesStatus(objProjectAttachment.StatusId.ToString())
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete ProjectAttachment named " & System.Web.HttpUtility.JavaScriptStringEncode(objProjectAttachment.FileName) & " ?')"
    End Sub

    ''' <summary>
    ''' An empty search box falls back to the normal binding, which keeps the current sort.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strsearch As String
        strsearch = txtSearch.Text.ToString()
        If strsearch.Length > 0 Then
            Grd.DataSource = BindGrid(strsearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        If strSource = Nothing Then
            Response.Redirect("Project.aspx")
        Else
            Response.Redirect("EmployeeProject.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Reloads the record so values not on the form come from storage, then copies the form values
    ''' over it. The file is saved after the record because the path on disk uses the guid and file
    ''' name that Save returns. SaveFile writes only when an upload is still waiting in Session.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objProjectAttachment = objProjectAttachments.GetById(ViewState("IDExpr").ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            GetValuse(True)
            SaveValues()
            SaveFile()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    ''' <summary>
    ''' Pre-fills the next ID as one more than the value IDCheck returns for this account and
    ''' project; for example, a result of 7 shows 8. The user can still edit it before saving.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        Dim intID As Integer = objProjectAttachments.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
        txtID.Text = intID.ToString
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' The record is not removed here. Its status is set to a fixed status id and saved, and then
    ''' the file stored under guid &amp; name is deleted from disk if present. Grid queries pass
    ''' True as their first argument, and the list is refreshed afterwards.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If Not ViewState("IDExpr") Is Nothing Then
            Try
                objProjectAttachment = objProjectAttachments.SetStatusGUID(ViewState("IDExpr").ToString, "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            Dim attachmentFile As FileInfo = New FileInfo(folder & objProjectAttachment.ProjectAttachmentId.ToString & objProjectAttachment.FileName)
            If attachmentFile.Exists Then
                System.IO.File.Delete(folder & objProjectAttachment.ProjectAttachmentId.ToString & objProjectAttachment.FileName)
            End If
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub
    ''' <summary>
    ''' A save needs an upload to have finished first, because afufile_UploadedComplete sets
    ''' ses_imgSize in an earlier async request. Without one, only the file-required label is shown.
    ''' The team notification is sent after SaveValues so it uses the saved file name.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSave.Click
        If Not Session("ses_imgSize") Is Nothing Then
            GetValuse()
            SaveValues()
            SaveFile()
            SendEmail()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        Else
            LabFile.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Does the same as imgSave_Click but keeps the panel open and pre-fills the next ID for
    ''' another entry. With no pending upload it does nothing and shows no label.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        If Not Session("ses_imgSize") Is Nothing Then
            GetValuse()
            SaveValues()
            SaveFile()
            SendEmail()
            ClearValue()
            Dim intID As Integer = objProjectAttachments.IDCheck(Session("ses_objEmployee").AccountId.ToString, strProjectId) + 1
            txtID.Text = intID.ToString
            DataGrid()
        End If
    End Sub

    ''' <summary>
    ''' Sends one queued message per member of the project team, but only when the account has this
    ''' notification template turned on. The parameter string for the file a.pdf is
    ''' &lt;Parameter&gt;&lt;FileName&gt;a.pdf&lt;/FileName&gt;&lt;/Parameter&gt;. An exception for
    ''' any member redirects to the error page, which ends the loop for the remaining members.
    ''' </summary>
    Private Sub SendEmail()
        Dim objEmailNotificationAccounts As New EmailNotificationAccounts
        If objEmailNotificationAccounts.IsEmailNotificationSend("803d60d7-5d38-477b-81c8-03a62a5de6bc", Session("ses_objEmployee").AccountId.ToString) = True Then
            Dim objProjectTeam As New ProjectTeam
            Dim objProjectTeams As New ProjectTeams
            Dim arrProjectTeams As New ArrayList
            arrProjectTeams = objProjectTeams.GetProjectTeams(True, "", strProjectId, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
            For Each objProjectTeam In arrProjectTeams
                Try
                    Dim objOutgoingMessage As New OutgoingMessage
                    Dim Message As String = "<Parameter>"
                    objOutgoingMessage.EmailTemplateId = New Guid("803d60d7-5d38-477b-81c8-03a62a5de6bc")
                    objOutgoingMessage.RecipientId = objProjectTeam.EmployeeId
                    objOutgoingMessage.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                    ' The send time is the server's current time converted into the employee's own
                    ' time zone.
                    objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    Message = Message & "<FileName>" & objProjectAttachment.FileName & "</FileName>"
                    objOutgoingMessage.ParameterString = Message & "</Parameter>"
                    eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString, False, "", True)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' In edit mode (a key in ViewState) a changed status goes through SetStatusGUID, whose
    ''' returned object replaces the loaded one before the modification fields are set on it. In add
    ''' mode the status and the creation fields are set instead. Account, project, ID and comments
    ''' are set in both cases.
    ''' </summary>
    Private Sub GetValuse(Optional bEdit As Boolean = False)
        If Not ViewState("IDExpr") Is Nothing Then
            objProjectAttachment.ProjectAttachmentId = New Guid(ViewState("IDExpr").ToString())
            If objProjectAttachment.StatusId <> New Guid(radStatus.SelectedItem.Value) Then
                objProjectAttachment = objProjectAttachments.SetStatusGUID(ViewState("IDExpr").ToString, radStatus.SelectedItem.Value)
            End If
            objProjectAttachment.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectAttachment.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objProjectAttachment.StatusId = New Guid(radStatus.SelectedItem.Value)
            objProjectAttachment.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectAttachment.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objProjectAttachment.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objProjectAttachment.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objProjectAttachment.ProjectId = New Guid(strProjectId)
        ' A blank ID is stored as 0, and otherwise the text is converted to an integer, so "12"
        ' becomes 12.
        objProjectAttachment.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objProjectAttachment.Comments = txtComments.Text.ToString
        ' Copies the pending upload's name, content type and size into the record. Clearing
        ' ses_imgSize means the next save needs a new upload; ses_afufile stays set until SaveFile
        ' has written the file.
        If Not Session("ses_imgSize") Is Nothing Then
            objProjectAttachment.Data = New Byte() {&H12, &HFF}
            ' Path.GetFileName drops any directory part the browser sent, keeping only the bare
            ' file name.
            objProjectAttachment.FileName = Path.GetFileName(CStr(Session("ses_afufile").FileName))
            objProjectAttachment.ContentType = Session("ses_afufile").ContentType
            objProjectAttachment.Size = Session("ses_imgSize")
            Session("ses_imgSize") = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs in the async upload request, before any save button is clicked. It keeps the stream
    ''' length and the upload control itself in Session so that a later postback can read the file's
    ''' details and save its content.
    ''' </summary>
    Private Sub afufile_UploadedComplete(sender As Object, e As AjaxControlToolkit.AsyncFileUploadEventArgs) Handles afufile.UploadedComplete
        If afufile.HasFile Then
            Dim size As System.IO.Stream = afufile.PostedFile.InputStream
            Session("ses_imgSize") = size.Length
            Session("ses_afufile") = afufile
        End If
    End Sub

    ''' <summary>
    ''' Save returns the stored object, which replaces the working copy so the later file save and
    ''' email use its ProjectAttachmentId. Only TSException is sent to the error page; any other
    ''' exception propagates.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objProjectAttachment = objProjectAttachments.Save(objProjectAttachment, True, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Creates the storage folder if it is missing, replaces any existing file with the same guid
    ''' &amp; name, and writes the uploaded content there. The upload is cleared from Session only
    ''' after a successful write.
    ''' </summary>
    Private Sub SaveFile()
        If Not Session("ses_afufile") Is Nothing Then
            Try
                Dim strFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BraveTra\ProjectAttachment\"
                Dim fldexists As Boolean = System.IO.Directory.Exists(strFolder)
                If fldexists = False Then
                    System.IO.Directory.CreateDirectory(strFolder)
                End If

                Dim strTargetPath As String = folder & objProjectAttachment.ProjectAttachmentId.ToString & Path.GetFileName(objProjectAttachment.FileName)
                Dim attachmentFile As FileInfo = New FileInfo(strTargetPath)
                If attachmentFile.Exists Then
                    System.IO.File.Delete(strTargetPath)
                End If
                Session("ses_afufile").SaveAs(strTargetPath)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

            Session("ses_afufile") = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns Guid.Empty when the list has no items; otherwise it parses the selected value, which
    ''' must be a valid guid.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        Dim strGuid As Guid
        If dd.Items.Count > 0 Then
            strGuid = New Guid(dd.SelectedItem.Value)
        End If
        Return strGuid
    End Function

    ''' <summary>
    ''' Renders the unfiltered, unsorted attachment list (without the guid column) as an HTML table
    ''' and sends it with a Word content type. Ending the response stops the rest of the page from
    ''' being rendered into the download.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim httpResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        httpResponse.Clear()
        httpResponse.Charset = ""
        httpResponse.ContentType = "application/vnd.ms-word "
        httpResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim grdExport As New System.Web.UI.WebControls.DataGrid()
                Try
                    grdExport.DataSource = objProjectAttachments.GetProjectAttachmentDataTable(True, "", strProjectId, "", "", 0, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    httpResponse.Redirect("ErrorPage.aspx")
                End Try
                grdExport.DataBind()
                grdExport.RenderControl(hw)
                httpResponse.Write(sw.ToString())
                httpResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Sends the same HTML table as the Word export, with an Excel content type and an .xls file
    ''' name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim httpResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        httpResponse.Clear()
        httpResponse.Charset = ""
        httpResponse.ContentType = "application/vnd.ms-excel"
        httpResponse.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim grdExport As New System.Web.UI.WebControls.DataGrid()
                Try
                    grdExport.DataSource = objProjectAttachments.GetProjectAttachmentDataTable(True, "", strProjectId, "", "", 0, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    httpResponse.Redirect("ErrorPage.aspx")
                End Try

                grdExport.DataBind()
                grdExport.RenderControl(hw)
                httpResponse.Write(sw.ToString())
                httpResponse.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Parses the rendered HTML table with iTextSharp's HTMLWorker into an A4 PDF that is written
    ''' straight to the response stream. Margins are left 10, right 10, top 10 and bottom 0 points.
    ''' The document must be opened before parsing and closed before the response ends, or the PDF
    ''' is incomplete.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim httpResponse As System.Web.HttpResponse = System.Web.HttpContext.Current.Response
        httpResponse.Clear()
        httpResponse.Charset = ""
        httpResponse.ContentType = "application/pdf"
        httpResponse.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim grdExport As New System.Web.UI.WebControls.DataGrid()
                Try
                    grdExport.DataSource = objProjectAttachments.GetProjectAttachmentDataTable(True, "", strProjectId, "", "", 0, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    httpResponse.Redirect("ErrorPage.aspx")
                End Try
                grdExport.DataBind()
                grdExport.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                ' Margins are given in the order left, right, top, bottom.
                Dim pdfdoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfdoc)
                PdfWriter.GetInstance(pdfdoc, httpResponse.OutputStream)
                pdfdoc.Open()
                htmlparser.Parse(sr)
                pdfdoc.Close()
                httpResponse.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Header names are written unquoted and every data field is quoted, each followed by a comma,
    ''' so each line ends with a trailing comma and then CRLF. Buffering is on so the whole file is
    ''' flushed in one piece before the response ends.
    ''' </summary>
    Private Sub btnCSV_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "

        Dim dt As New DataTable
        Dim builder As New StringBuilder
        Try
            dt = objProjectAttachments.GetProjectAttachmentDataTable(True, "", strProjectId, "", "", 0, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        'Add Column Headers
        For j As Integer = 0 To dt.Columns.Count - 1
            builder.Append(dt.Columns(j).ColumnName + ",")
        Next
        builder.Append(vbCr & vbLf)

        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                'Add the Data rows.
                builder.Append(CsvField(dt.Rows(i)(k).ToString()) + ",")
            Next
            'Add New Line.
            builder.Append(vbCr & vbLf)
        Next

        'Write and end response
        Response.Output.Write(builder.ToString)
        Response.Flush()
        Response.End()
    End Sub

    ''' <summary>
    ''' Builds the download link. The guid and file name are joined exactly as on disk and
    ''' URL-encoded as one value; for example, a file name a b.pdf gives
    ''' FileName=&lt;guid&gt;a+b.pdf.
    ''' </summary>
    Public Function GetFileURL(ByVal gudProjectAttachmentId As Guid, ByVal strFileName As String) As String
        Return "ProjectAttachmentDownload.aspx?ProjectId=" & strProjectId & "&FileName=" & System.Web.HttpUtility.UrlEncode(gudProjectAttachmentId.ToString & strFileName)
    End Function

    ''' <summary>
    ''' Wraps the value in quotes and doubles any inner quote, so He said "hi" becomes "He said
    ''' ""hi""", and embedded commas or line breaks stay inside one field.
    ''' </summary>
    Private Function CsvField(ByVal strValue As String) As String
        Return """" & strValue.Replace("""", """""") & """"
    End Function

End Class
