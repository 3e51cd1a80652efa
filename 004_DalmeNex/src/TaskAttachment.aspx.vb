Imports TTS
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Shows, adds, edits, deletes and exports the attachments of one task, which is named by the
''' TaskId query value and must belong to the signed-in employee's account. Page_Load checks the
''' session and the task's owner, sets up the page tags and, on first load, binds the grid and the
''' status list. Selecting a grid row loads that record into the edit panel and keeps its key in
''' ViewState("IDExpr"), which later tells the save code whether it is editing or adding. An upload
''' first lands in Session through the async upload event. Saving then copies the upload's metadata
''' into the record, stores the record, and writes the file to a folder on disk named by record id
''' and file name.
''' </summary>
Public Class TaskAttachment
    Inherits System.Web.UI.Page

    Private GeneralPreferences As New GeneralPreferences
    Private GeneralPreferencess As New GeneralPreferencess
    ''' <summary>
    ''' Current attachment record, shared by SetValue, GetValuse, SaveValues, SaveFile and the
    ''' delete handler within one postback.
    ''' </summary>
    Private objTaskAttachment As New TTS.TaskAttachment
    Private objTaskAttachments As New TTS.TaskAttachments
    Private objTask As New TTS.Task
    Private objTasks As New TTS.Tasks

    ''' <summary>
    ''' Task key taken from the query string on every request; the queries, the new TaskId on saves
    ''' and the download links all use it.
    ''' </summary>
    Private strTaskId As String = ""

    ''' <summary>
    ''' Passed to Utilities.GetStatus when the status radio list is filled.
    ''' </summary>
    Private bSetStatusEnabeDisable As Boolean = True
    Private dt As DataTable = New DataTable
    ''' <summary>
    ''' Columns for the on-screen grid, including the TaskAttachmentId key that row selection and
    ''' download links depend on.
    ''' </summary>
    Dim strField() As String = {"tblTaskAttachment.TaskAttachmentId", "tblTaskAttachment.ID", "tblTaskAttachment.FileName", "tblTaskAttachment.Comments", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns without the TaskAttachmentId key, so that Word, Excel, PDF and CSV exports
    ''' leave the GUID column out.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblTaskAttachment.ID", "tblTaskAttachment.FileName", "tblTaskAttachment.Comments", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Left outer join, so attachments with no matching status still appear, with an empty
    ''' StatusName.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblTaskAttachment.StatusId = tblStatus.StatusId"}
    Dim strSource As String = ""
    ''' <summary>
    ''' Root folder for stored files, under the application-data folder; AttachmentPath appends the
    ''' per-file name to it.
    ''' </summary>
    Private folder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                        + "\BraveTra\TaskAttachment\"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No session object means no login, so the user goes back to the login page before any
        ' task data is read.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        ' A missing or empty TaskId stops the response at once, because every later query needs
        ' it.
        strTaskId = Request.QueryString("TaskId")
        If String.IsNullOrEmpty(strTaskId) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Response.Redirect ends the request by default, so a failed lookup never reaches the
        ' account check below.
        Try
            objTask = objTasks.GetById(strTaskId)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The task's account must match the session employee's account; otherwise the page stops,
        ' so one account cannot open another's attachments by changing TaskId.
        If objTask.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Source sets which breadcrumb trail and back target are used: none, "MyTask", or any
        ' other value for the employee-project path.
        strSource = Request.QueryString("Source")
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' Preferences are loaded on every request, but only the first load uses them, to set the
        ' grid page size.
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        If Not IsPostBack Then
            Grd.PageSize = GeneralPreferences.PageSize.Size

            Dim objNavigation As NavigationTag = Me.Page.FindControl("tagNavigation")
            ' In VB, a string compared with Nothing is also equal to "", so an empty Source takes
            ' the same branch as a missing one.
            If strSource = Nothing Then
                objNavigation.AddLink("Project", "Project.aspx")
                objNavigation.AddLink("Task", "Task.aspx?ProjectId=" & objTask.ProjectId.ToString())
                objNavigation.AddLink("Attachment", "TaskAttachment.aspx?TaskId=" & objTask.TaskId.ToString())
            ElseIf strSource = "MyTask" Then
                objNavigation.AddLink("My Task", "EmployeeTask.aspx")
                objNavigation.AddLink("Attachment", "TaskAttachment.aspx?TaskId=" & objTask.TaskId.ToString() & "&Source=MyTask")
            Else
                objNavigation.AddLink("My Project", "EmployeeProject.aspx")
                objNavigation.AddLink("Task", "EmployeeTask.aspx?ProjectId=" & objTask.ProjectId.ToString())
                objNavigation.AddLink("Attachment", "TaskAttachment.aspx?TaskId=" & objTask.TaskId.ToString() & "&Source=MyProject")
            End If

            Dim objMenuTag As MenuTag = Me.Page.FindControl("tagMenu")
            objMenuTag.strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
            objMenuTag.strMenuItem = "Project"

            ' Grid and status list are bound only on first load; after that they come back from
            ' ViewState, and handlers rebind only when data changes.
            DataGrid()
            FillStatusRadioList()
        End If
        ' These labels are hidden again on every request, whatever a handler set before.
        LabID.Visible = False
        LabFile.Visible = False
    End Sub
    ''' <summary>
    ''' Finds the page's shared tag controls by ID, applies file privileges, and puts the task name
    ''' in the three header areas; it runs on every request, after objTask has been loaded.
    ''' </summary>
    Private Sub LoadTag()
        Dim objStartTag As StartTags = Me.Page.FindControl("tagStartTags")
        objStartTag.SetFilePrivileges()
        Dim objHeader As HeaderTag = Me.Page.FindControl("tagHeader")
        objHeader.strHeader = objTask.TaskName + " - Attachments"
        Dim objFormTag As FormTagA = Me.Page.FindControl("tagFormA")
        objFormTag.strHeader = objTask.TaskName + " - TaskAttachment"
        Dim objFormTagC As FormTagC = Me.Page.FindControl("tagFormC")
        objFormTagC.strHeader = objTask.TaskName + " - TaskAttachments"
    End Sub

    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim alStatuss As New ArrayList
        Try
            ' A lookup failure sends the user to the error page; otherwise the returned list feeds
            ' the radio buttons.
            alStatuss = TTS.Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = alStatuss
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' Selection is set to the first item before DataBind; ClearValue later moves it to the
        ' second item.
        radStatus.SelectedIndex = 0
        radStatus.DataBind()
    End Sub
    ''' <summary>
    ''' Linear search over the radio items for a matching StatusId value; with no match, the current
    ''' selection stays as it is.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim inti As Integer = 0
        For inti = 0 To radStatus.Items.Count - 1
            If strStatusId = radStatus.Items(inti).Value Then
                radStatus.SelectedIndex = inti
                Exit For
            End If
        Next
    End Sub

#Region " Grid Tasks "

    ''' <summary>
    ''' Full reload of the task's attachments with no sort or filter; it is used on first load and
    ''' after each add, edit or delete.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objTaskAttachments.GetTaskAttachmentDataTable(True, "", 0, strTaskId, "", "", 0L, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        ' An empty result hides no rows but shows the "no attachment" message in place of the
        ' table.
        If dt.Rows.Count > 0 Then
            lblNoRecordMessage.Visible = False
        Else
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Task Attachment found)"
        End If
    End Sub

    ''' <summary>
    ''' Paging rebinds through BindGrid(), so the current sort is kept but any search filter is
    ''' dropped, and the search box and edit fields are cleared to match.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' The selected row's data key becomes the edit target: SetValue fills the form, and IDExpr
    ''' keeps the key across postbacks for update, delete and GetValuse.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips the direction between " ASC" and " DESC"; clicking a
    ''' new column starts at " ASC". For example, FileName, then FileName, then Comments gives
    ''' "FileName ASC", "FileName DESC", "Comments ASC".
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
            ' The leading space matters, because the direction text is joined straight onto the
            ' column name to make the DataView sort string.
            ViewState("sortExprType") = " ASC"
        End If
        ViewState("sortExpr") = e.SortExpression

        Grd.DataSource = BindGrid()
        Grd.DataBind()

        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Reloads the data and, when a sort was chosen, returns a view sorted by ViewState("sortExpr")
    ''' &amp; ViewState("sortExprType"); with no sort chosen it returns the table's default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dv As New DataView

        Try
            dt = objTaskAttachments.GetTaskAttachmentDataTable(True, "", 0, strTaskId, "", "", 0L, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If ViewState("sortExpr") IsNot Nothing Then
            dv = New DataView
            dv.Table = dt
            dv.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dv = dt.DefaultView
        End If

        Return dv
    End Function

    ''' <summary>
    ''' Search overload that reloads the data and returns an unsorted view filtered on file name,
    ''' status name or comments containing the text, or an ID equal to the digits in the text.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dv As New DataView
        Try
            dt = objTaskAttachments.GetTaskAttachmentDataTable(True, "", 0, strTaskId, "", "", 0L, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dv = New DataView
        dv.Table = dt
        dv.Sort = String.Empty
        Dim strSearchLocal As String = strSearch
        ' All non-digits are stripped for the ID test, so "file 12a" gives 12; text with no digits
        ' fails TryParse and leaves 0, which gives "ID in (0)".
        Dim regex As New System.Text.RegularExpressions.Regex("[^0-9]")
        strSearchLocal = regex.Replace(strSearchLocal, "")
        Dim intNumberSearch As Integer
        Integer.TryParse(strSearchLocal, intNumberSearch)

        ' The wildcard and bracket characters *, %, [ and ] are wrapped in brackets so they match
        ' literally in a DataView LIKE, and quotes are doubled; for example 50% becomes 50[%] and
        ' O'Neil becomes O''Neil.
        Dim strSearchFilter As String = System.Text.RegularExpressions.Regex.Replace(strSearch, "[\*%\[\]]", "[$0]").Replace("'", "''")
        dv.RowFilter = "FileName LIKE '%" & strSearchFilter & "%'" +
                       " Or StatusName LIKE '%" & strSearchFilter & "%'" +
                       " Or Comments LIKE '%" & strSearchFilter & "%'" +
                       " Or ID in (" & intNumberSearch & ")"
        Return dv
    End Function

    ''' <summary>
    ''' Puts the edit panel back into "new record" mode: the fields are cleared, the selection and
    ''' IDExpr are removed, and only the add buttons are shown.
    ''' </summary>
    Private Sub ClearValue()
        txtID.Text = ""
        txtComments.Text = ""
        ' Selects the second status item, not the first, as the default for a new entry.
        radStatus.SelectedIndex = 1
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
    End Sub

    ''' <summary>
    ''' Loads one attachment by key into objTaskAttachment and switches the panel to edit mode with
    ''' update and delete shown.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objTaskAttachment = objTaskAttachments.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' A stored ID of 0 is shown as an empty box; GetValuse turns an empty box back into 0.
        txtID.Text = IIf(objTaskAttachment.ID = 0, "", objTaskAttachment.ID)

        txtComments.Text = objTaskAttachment.Comments.ToString()
        SetValuesStatus(objTaskAttachment.StatusId.ToString())
        imgSave.Visible = False
        btnSaveMore.Visible = False
        imgDelete.Visible = True
        imgupdate.Visible = True
        ' The file name is JavaScript-encoded so that quotes or backslashes in it cannot break the
        ' inline confirm script.
        imgDelete.Attributes("onclick") = "javascript:return " & "confirm('Delete TaskAttachment named " + HttpUtility.JavaScriptStringEncode(objTaskAttachment.FileName) & " ?')"
    End Sub

#End Region

    ''' <summary>
    ''' A non-empty search uses the filtered overload; an empty one falls back to the normal sorted
    ''' reload.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSearch As String = txtSearch.Text.ToString()

        If strSearch.Length > 0 Then
            Grd.DataSource = BindGrid(strSearch)
        Else
            Grd.DataSource = BindGrid()
        End If
        Grd.DataBind()
        ClearValue()
    End Sub

    ''' <summary>
    ''' Back target follows the same three Source cases as the breadcrumb trail in Page_Load.
    ''' </summary>
    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        If strSource = Nothing Then
            Response.Redirect("Task.aspx?projectId=" & objTask.ProjectId.ToString())
        ElseIf strSource = "MyTask" Then
            Response.Redirect("EmployeeTask.aspx")
        Else
            Response.Redirect("EmployeeTask.aspx?projectId=" & objTask.ProjectId.ToString())
        End If
    End Sub

#Region " Add/Edit/Delete Tasks "

    ''' <summary>
    ''' Update works only while a row is selected, which is when IDExpr is set.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                ' The record is reloaded from storage first, so fields the form does not edit keep
                ' their stored values when GetValuse overwrites the rest.
                objTaskAttachment = objTaskAttachments.GetById(ViewState("IDExpr").ToString())
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            GetValuse(True)
            ' SaveValues runs before SaveFile, and GetValuse must run before SaveFile, because
            ' SaveFile clears the uploaded file held in Session.
            SaveValues()
            SaveFile()
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        ' Suggested number for the new entry is IDCheck's result plus one; for example, a result
        ' of 7 puts 8 in the ID box.
        Dim newId As Integer = objTaskAttachments.IDCheck(Session("ses_objEmployee").AccountId.ToString(), strTaskId) + 1
        txtID.Text = newId.ToString()
        upAddIn.Visible = True
    End Sub

    ''' <summary>
    ''' Delete works only on a selected row.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                ' The record is marked with one fixed status id through SetStatusGUID; the saved
                ' record is then kept and its stored file is removed from disk.
                objTaskAttachment = objTaskAttachments.SetStatusGUID(ViewState("IDExpr").ToString(), "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            ' The path is built from the record returned by SetStatusGUID, so it must still carry
            ' the same id and file name used when the file was written.
            Dim dlFile As System.IO.FileInfo = New System.IO.FileInfo(AttachmentPath(objTaskAttachment))
            If dlFile.Exists() Then
                IO.File.Delete(AttachmentPath(objTaskAttachment))
            End If
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves a new entry from the form, writes any pending upload, then closes the panel and
    ''' reloads the grid.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        SaveFile()
        ClearValue()
        upAddIn.Visible = False
        DataGrid()
        Grd.Focus()
    End Sub

    ''' <summary>
    ''' Same as save, except the panel stays open with the next suggested ID filled in, for entering
    ''' several attachments in a row.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        SaveFile()
        ClearValue()
        Dim newId As Integer = objTaskAttachments.IDCheck(Session("ses_objEmployee").AccountId.ToString(), strTaskId) + 1
        txtID.Text = newId.ToString()
        DataGrid()
    End Sub

    ''' <summary>
    ''' Copies the form fields and session data into objTaskAttachment; the IDExpr key decides
    ''' between edit fields, such as modification date and modifier, and new-record fields, such as
    ''' status, creation date and creator.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objTaskAttachment.TaskAttachmentId = New Guid(ViewState("IDExpr").ToString())
            ' On a status change the object is replaced by SetStatusGUID's result, so fields set
            ' earlier on the old object, including the TaskAttachmentId just above, come from that
            ' result instead.
            If Not objTaskAttachment.StatusId = New Guid(radStatus.SelectedItem.Value) Then
                objTaskAttachment = objTaskAttachments.SetStatusGUID(ViewState("IDExpr").ToString(), radStatus.SelectedItem.Value)
            End If
            ' Timestamps are converted from server time to the employee's configured time zone; an
            ' unknown zone id makes FindSystemTimeZoneById throw.
            objTaskAttachment.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTaskAttachment.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
        Else
            ' New records take their status from the radio list and record the same converted time
            ' as both status-change and creation date.
            objTaskAttachment.StatusId = New Guid(radStatus.SelectedItem.Value)
            objTaskAttachment.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTaskAttachment.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
            objTaskAttachment.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objTaskAttachment.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
        ' An empty ID box is stored as 0; other text relies on VB implicit conversion, so
        ' non-numeric text fails at this line.
        objTaskAttachment.ID = IIf(txtID.Text = "", 0, txtID.Text)
        objTaskAttachment.TaskId = New Guid(strTaskId)
        objTaskAttachment.Comments = txtComments.Text.ToString()

        ' ses_imgSize is set only by the async upload event, so file fields change only when a new
        ' file was uploaded since the last save.
        If Session("ses_imgSize") IsNot Nothing Then
            ' Data is set to a fixed two-byte array here; the uploaded bytes themselves are
            ' written to disk by SaveFile.
            objTaskAttachment.Data = New Byte(1) {&H12, &HFF}
            objTaskAttachment.FileName = Path.GetFileName(Session("ses_afufile").FileName)
            objTaskAttachment.ContentType = Session("ses_afufile").ContentType
            objTaskAttachment.Size = Session("ses_imgSize")
            ' Clearing the size marker means that a later save without a new upload keeps the
            ' stored file name, type and size.
            Session("ses_imgSize") = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only TSException is routed to the error page; any other exception from Save propagates.
    ''' </summary>
    Private Sub SaveValues()
        Try
            objTaskAttachments.Save(objTaskAttachment, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the storage folder exists, then replaces the file at this record's path with the
    ''' pending upload, if there is one.
    ''' </summary>
    Private Sub SaveFile()
        Try
            Dim strFolderPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                        + "\BraveTra\TaskAttachment\"
            Dim bExists As Boolean = IO.Directory.Exists(strFolderPath)
            If Not bExists Then
                IO.Directory.CreateDirectory(strFolderPath)
            End If
            ' Without a pending upload, nothing on disk changes; the directory check above still
            ' runs.
            If Session("ses_afufile") IsNot Nothing Then
                Dim dlFile As System.IO.FileInfo = New System.IO.FileInfo(AttachmentPath(objTaskAttachment))
                If dlFile.Exists() Then
                    IO.File.Delete(AttachmentPath(objTaskAttachment))
                End If
                Session("ses_afufile").SaveAs(AttachmentPath(objTaskAttachment))
            End If
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The upload is cleared even when none was pending or writing failed, so the next save
        ' cannot write the same file again.
        Session("ses_afufile") = Nothing
    End Sub

    ''' <summary>
    ''' Joins the folder, the record's GUID and the bare file name with no separator; for example,
    ''' id G and name "report.pdf" give folder\Greport.pdf. GetFileName strips any directory part,
    ''' so "..\x.txt" becomes "x.txt".
    ''' </summary>
    Private Function AttachmentPath(ByVal attachment As TTS.TaskAttachment) As String
        Return folder & attachment.TaskAttachmentId.ToString() & Path.GetFileName(attachment.FileName)
    End Function

#End Region

    ''' <summary>
    ''' Returns the selected value as a Guid, or Guid.Empty when the list has no items, because the
    ''' function's return value is never assigned in that case.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function

#Region " Reports "

    ''' <summary>
    ''' Word export: renders a throwaway DataGrid of all the task's attachments, without the key
    ''' column, to HTML and sends it as a .doc download; Response.End stops the normal page from
    ''' rendering after it.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim attachment As String = "attachment;filename=GridViewExport.doc"
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.Charset = ""
        HttpContext.Current.Response.ContentType = "application/vnd.ms-word "
        HttpContext.Current.Response.AddHeader("content-disposition", attachment)
        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New System.Web.UI.WebControls.DataGrid()
                Try
                    dg.DataSource = objTaskAttachments.GetTaskAttachmentDataTable(True, "", 0, strTaskId, "", "", 0L, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    HttpContext.Current.Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)
                HttpContext.Current.Response.Write(sw.ToString())
                HttpContext.Current.Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Excel export: the same HTML table as the Word export, sent with an Excel content type and an
    ''' .xls file name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim attachment As String = "attachment;filename=GridViewExport.xls"
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.Charset = ""
        HttpContext.Current.Response.ContentType = "application/vnd.ms-excel"
        HttpContext.Current.Response.AddHeader("Content-Disposition", attachment)

        Using sw As New StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim dg As New System.Web.UI.WebControls.DataGrid()
                Try
                    dg.DataSource = objTaskAttachments.GetTaskAttachmentDataTable(True, "", 0, strTaskId, "", "", 0L, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    HttpContext.Current.Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                HttpContext.Current.Response.Write(sw.ToString())
                HttpContext.Current.Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' PDF export: the grid's HTML is parsed by iTextSharp's HTMLWorker into an A4 document written
    ''' directly to the response stream.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim attachment As String = "attachment;filename=GridViewExport.pdf"
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.Charset = ""
        HttpContext.Current.Response.ContentType = "application/pdf"
        HttpContext.Current.Response.AddHeader("content-disposition", attachment)

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim dg As New System.Web.UI.WebControls.DataGrid()

                Try
                    dg.DataSource = objTaskAttachments.GetTaskAttachmentDataTable(True, "", 0, strTaskId, "", "", 0L, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    HttpContext.Current.Response.Redirect("ErrorPage.aspx")
                End Try
                dg.DataBind()
                dg.RenderControl(hw)

                Dim sr As New System.IO.StringReader(sw.ToString())
                ' Page margins are left, right and top 10 points and bottom 0.
                Dim pdfdoc As New iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New iTextSharp.text.html.simpleparser.HTMLWorker(pdfdoc)
                ' Attaching the writer before Open is required, so that parsed content streams
                ' straight into the HTTP output.
                iTextSharp.text.pdf.PdfWriter.GetInstance(pdfdoc, HttpContext.Current.Response.OutputStream)
                pdfdoc.Open()
                htmlparser.Parse(sr)
                pdfdoc.Close()

                HttpContext.Current.Response.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' CSV export: a header row of column names, then one line per row, each value followed by a
    ''' comma, so every line ends with a trailing comma before CRLF.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dt As New DataTable()
        Dim sb As New StringBuilder()
        Try
            dt = objTaskAttachments.GetTaskAttachmentDataTable(True, "", 0, strTaskId, "", "", 0L, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Header names are written without CsvField quoting; only the data cells are escaped.
        For k As Integer = 0 To dt.Columns.Count - 1
            sb.Append(dt.Columns(k).ColumnName + ","c)
        Next
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dt.Rows.Count - 1
            For k As Integer = 0 To dt.Columns.Count - 1
                sb.Append(CsvField(dt.Rows(i)(k).ToString()) + ","c)
            Next
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()
    End Sub

    ''' <summary>
    ''' Quotes a value only when it contains a comma, a quote, CR or LF, and doubles inner quotes;
    ''' for example, ab"c becomes "ab""c" while abc stays as it is.
    ''' </summary>
    Private Function CsvField(ByVal value As String) As String
        If value.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function

#End Region

#Region " Ajax "

    ''' <summary>
    ''' Runs when the async upload finishes and stores the length and the upload control in Session,
    ''' where GetValuse and SaveFile use them on the next save postback.
    ''' </summary>
    Private Sub afufile_UploadedComplete(ByVal sender As Object, ByVal e As AjaxControlToolkit.AsyncFileUploadEventArgs) Handles afufile.UploadedComplete
        If Me.afufile.HasFile Then

            Dim fs As Stream = Me.afufile.PostedFile.InputStream


            Session("ses_imgSize") = fs.Length
            Session("ses_afufile") = afufile

        End If
    End Sub

    ''' <summary>
    ''' Builds a download link whose FileName value is the attachment GUID joined to the file name,
    ''' the same naming as AttachmentPath, URL-encoded as one value; a space, for example, becomes
    ''' "+".
    ''' </summary>
    Public Function GetFileURL(ByVal gudTaskAttachmentId As Guid, ByVal strFileName As String) As String
        GetFileURL = "TaskAttachmentDownload.aspx?TaskId=" & strTaskId & "&FileName=" & HttpUtility.UrlEncode(gudTaskAttachmentId.ToString() & strFileName)
    End Function

#End Region

End Class
