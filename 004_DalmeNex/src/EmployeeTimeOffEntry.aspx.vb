Imports System.Drawing.Color
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Drawing
Imports Microsoft.Reporting.WebForms

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Security
Imports TTS
Imports System.Net.Security
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text.RegularExpressions

Imports System.Text
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Class EmployeeTimeOffEntry
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Loaded again on every request in Page_Load from the session account; its PageSize sets the
    ''' grid's page size on the first load only.
    ''' </summary>
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objEmployeeTimeOff As New TTS.EmployeeTimeOff
    Dim objEmployeeTimeOffs As New TTS.EmployeeTimeOffs
    Dim objEmployeeTimeOffStatuss As New TTS.EmployeeTimeOffStatuss
    Dim objEmployeeTimeOffAprovals As New TTS.EmployeeTimeOffAprovals
    Public objEmployeeTimeOffSetup As New TTS.TimeOffSetup
    Public objEmployeeTimeOffSetups As New TTS.TimeOffSetups
    ''' <summary>
    ''' Declared but not read by any method in this class.
    ''' </summary>
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Holds the last time-off table fetched by DataGrid or BindGrid. A fresh page instance is
    ''' built for each request, so every handler that rebinds Grd fetches the data again rather than
    ''' reusing this.
    ''' </summary>
    Dim dt As New DataTable
    Dim dtEmployeeTimeOffStatus As New DataTable

    ''' <summary>
    ''' SELECT column list for the main grid. Start and end dates come back from SQL Server as text
    ''' in the month-day-year form of style 107, cut to 12 characters. So sorting on those columns
    ''' in a DataView orders them as strings, and the search filter's LIKE tests match against that
    ''' text.
    ''' </summary>
    Dim strField() As String = {"tblEmployeeTimeOff.EmployeeTimeOffId", "tblEmployeeTimeOff.EmployeeId", "tblEmployeeTimeOff.TimeOffTypeId", "tblEmployeeTimeOff.Description", "tblTimeOffType.Name as TimeOffTypeName", "tblEmployeeTimeOff.HoursOff",
                                "LEFT(CONVERT(VARCHAR, tblEmployeeTimeOff.StartDate, 107), 12) as StartDate", "LEFT(CONVERT(VARCHAR, tblEmployeeTimeOff.EndDate, 107), 12) as EndDate", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' Same columns as strField minus the two Id columns. Only the Word, Excel, PDF and CSV exports
    ''' use it, so their files contain no GUID keys.
    ''' </summary>
    Dim strFieldWithoutId() As String = {"tblEmployeeTimeOff.Description", "tblTimeOffType.Name as TimeOffTypeName", "tblEmployeeTimeOff.HoursOff",
                                "LEFT(CONVERT(VARCHAR, tblEmployeeTimeOff.StartDate, 107), 12) as StartDate", "LEFT(CONVERT(VARCHAR, tblEmployeeTimeOff.EndDate, 107), 12) as EndDate", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' LEFT OUTER JOINs keep time-off rows whose type or status has no match; those rows show a
    ''' null TimeOffTypeName or StatusName instead of being dropped.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblTimeOffType on tblEmployeeTimeOff.TimeOffTypeId = tblTimeOffType.TimeOffTypeId",
                               " LEFT OUTER JOIN tblStatus on tblEmployeeTimeOff.StatusId = tblStatus.StatusId"}

    ''' <summary>
    ''' Columns for the balance grid: Earned, Consumed and Available per time-off type.
    ''' UpdateEmployeeTimeOffStatus changes Consumed and Available when a request is saved without
    ''' needing approval.
    ''' </summary>
    Dim strFieldEmployeeTimeOffStatus() As String = {"tblEmployeeTimeOffStatus.EmployeeTimeOffStatusId", "tblTimeOffType.Name as TimeOffTypeName", "tblEmployeeTimeOffStatus.Earned",
                            "tblEmployeeTimeOffStatus.Consumed", "tblEmployeeTimeOffStatus.Available"}
    Dim strJoinEmployeeTimeOffStatus() As String = {" LEFT OUTER JOIN tblTimeOffType on tblEmployeeTimeOffStatus.TimeOffTypeId = tblTimeOffType.TimeOffTypeId"}
    Dim strEmployeeTimeOff As String = ""
    Dim CmingFromApproval As String = ""
    ''' <summary>
    ''' Runs on every request. It rejects requests with no session object, then loads the record id,
    ''' account setup and preferences. On the first load only, it binds both grids and the three
    ''' dropdowns and opens a record named in the query string. The Approval query check sits
    ''' outside the IsPostBack block, so those buttons stay hidden on every postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            ' Response.End stops the request here, so the session values read further down can be
            ' assumed present after this check.
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strEmployeeTimeOff = Request.QueryString("EmployeeTimeOffId")
        objEmployeeTimeOffSetup = objEmployeeTimeOffSetups.GetById(Session("ses_objEmployee").AccountId.ToString())
        LoadTag()
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())


        If (Not IsPostBack) Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            CType(Page.FindControl("tagNavigation"), NavigationTag).AddLink("My TimeOff", "EmployeeTimeOffEntry.aspx")
            Dim tagMenu As MenuTag = DirectCast(Page.FindControl("tagMenu"), MenuTag)
            tagMenu.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            tagMenu.strMenuItem = "Manage Approval"
            tagMenu.strMenuItem = "My TimeOff"
            ' The dropdowns are filled before ViewState("IDExpr") is set below. On this path they
            ' always get the fixed GUID filter argument, even when a record id is in the query
            ' string.
            DataGrid()
            DataGridEmployeeTimeOffStatus()
            FillStatusRadioList()
            TimeOffTypeDropDown()
            ProjectDropDown()
            If strEmployeeTimeOff IsNot Nothing Then
                ' ViewState("IDExpr") is the id of the record being edited. GetValuse, Submit,
                ' UnSubmit, Update and Delete all act on it, and ClearValue resets it to Nothing
                ' so the next save creates a new record.
                ViewState("IDExpr") = strEmployeeTimeOff
                SetValue(strEmployeeTimeOff)
                upAddIn.Visible = True
                txtSearch.Text = ""
            End If
        End If
        CmingFromApproval = Request.QueryString("Approval")
        ' A non-empty Approval parameter opens the page read-only from the approval screen. The
        ' add, cancel and unsubmit buttons are hidden; btnback uses the same parameter to choose
        ' where to return.
        If CmingFromApproval <> "" Then
            btnUnSubmit.Visible = False
            btnAdd.Visible = False
            btnCancel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Sets the headers of the page's user-control tags. It runs on every request because those
    ''' header values are not kept between postbacks here.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        tagStartTags.SetFilePrivileges()
        Dim tagHeader As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = "My TimeOff"
        Dim tagFormA As FormTagA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        tagFormA.strHeader = "TimeOff Request"
        Dim tagFormC As FormTagC = DirectCast(Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = "TimeOff Requests"
        Dim tagFormC1 As FormTagC = DirectCast(Page.FindControl("FormTagC1"), FormTagC)
        tagFormC1.strHeader = "TimeOff Status"
    End Sub
    ''' <summary>
    ''' Public so it can be called from outside the code-behind. It passes the type and employee
    ''' ids, plus the session account id, to GetAvailableEmployeeTimeOff and returns that call's
    ''' result unchanged.
    ''' </summary>
    Function GetAvailableLeave(ByVal gudTimeOffTypeId As String, gudEmployeeId As String) As String
        Return objEmployeeTimeOffStatuss.GetAvailableEmployeeTimeOff(gudTimeOffTypeId, gudEmployeeId, Session("ses_objEmployee").AccountId.ToString())

    End Function
    ''' <summary>
    ''' Fills ddStatus from TTS.Utilities.GetStatus and preselects the status GUID that ClearValue
    ''' also restores. On a lookup failure it stores the exception in the session and goes to
    ''' ErrorPage.aspx.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arStatus As New ArrayList()
        Try
            arStatus = TTS.Utilities.GetStatus("", True, False, "3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try
        ddStatus.DataSource = arStatus
        ddStatus.DataValueField = "StatusId"
        ddStatus.DataTextField = "Name"
        ' SelectedValue may be set before DataBind; the list applies it once the items exist. The
        ' same GUID is the status btnUnSubmit_Click returns a request to.
        ddStatus.SelectedValue = "35dcbd01-8b93-4cfa-9039-8d38370c869a"
        ddStatus.DataBind()

    End Sub
    ''' <summary>
    ''' Selects the ddStatus item whose value equals strStatusId. If nothing matches, the current
    ''' selection is left as it was.
    ''' </summary>
    Private Sub SetValuesStatus(ByVal strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To ddStatus.Items.Count - 1
            If strStatusId = ddStatus.Items(i).Value Then
                ddStatus.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills ddProjectName with the account's projects and puts a "&lt;None&gt;" entry with the
    ''' empty Guid first. That entry is preselected, so GetValuse always has a parseable ProjectId
    ''' even when no project is chosen.
    ''' </summary>
    Private Sub ProjectDropDown()
        Try
            Dim objProject As New TTS.Project
            Dim objProjects As New TTS.Projects()
            Dim arProjects As New ArrayList()
            ' The IDExpr check switches one filter argument. With no record open, the fixed GUID
            ' is passed; while a record is being edited, an empty string is passed in its place.
            arProjects = objProjects.GetProjects(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
            objProject.ProjectName = "<None>"
            objProject.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")
            arProjects.Insert(0, objProject)
            ddProjectName.DataSource = arProjects
            ddProjectName.DataValueField = "ProjectId"
            ddProjectName.DataTextField = "ProjectName"
            ddProjectName.SelectedValue = "00000000-0000-0000-0000-000000000000"
            ddProjectName.DataBind()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Fills ddTimeOffType using the same IDExpr-dependent filter argument as ProjectDropDown. No
    ''' blank entry is added, so with a non-empty list the first type is selected by default.
    ''' </summary>
    Private Sub TimeOffTypeDropDown()
        Dim objTimeOffType As New TTS.TimeOffType
        Dim objTimeOffTypes As New TTS.TimeOffTypes()
        Dim arTimeOffTypes As New ArrayList()
        Try
            arTimeOffTypes = objTimeOffTypes.GetTimeOffTypes(True, "", "", "", IIf(ViewState("IDExpr") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try
        ddTimeOffType.DataSource = arTimeOffTypes
        ddTimeOffType.DataValueField = "TimeOffTypeId"
        ddTimeOffType.DataTextField = "Name"
        ddTimeOffType.DataBind()
    End Sub
    ''' <summary>
    ''' Selects the loaded record's time-off type in ddTimeOffType by comparing string forms of the
    ''' GUID. It does nothing when objEmployeeTimeOff has an empty id, such as a new, unsaved
    ''' object.
    ''' </summary>
    Private Sub SetTimeOffTypeDropdown()
        Dim i As Integer
        If objEmployeeTimeOff.EmployeeTimeOffId <> Nothing Then
            For i = 0 To ddTimeOffType.Items.Count - 1
                If objEmployeeTimeOff.TimeOffTypeId.ToString = ddTimeOffType.Items(i).Value Then
                    ddTimeOffType.SelectedIndex = i
                    ddTimeOffType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fetches the session employee's time-off rows for the current account and binds them to Grd
    ''' with no sort or filter. When there are no rows, it shows the "no records" label instead.
    ''' </summary>
    Private Sub DataGrid()
        Try
            dt = objEmployeeTimeOffs.GetEmployeeTimeOffDataTable(True, "", "", #1/1/1900#, #1/1/1900#, 0, 0, "", Session("ses_objEmployee").EmployeeId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), #1/1/1900#, "", "", "", "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Grd.DataSource = dt
        Grd.DataBind()
        If dt.Rows.Count <= 0 Then
            lblNoRecordMessage.Visible = True
            lblNoRecordMessage.Text = "<br/>(No Employee Time Off found)"
        Else
            lblNoRecordMessage.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Binds the balance grid with the employee's per-type Earned, Consumed and Available values.
    ''' It is called again after saves so changes by UpdateEmployeeTimeOffStatus show at once.
    ''' </summary>
    Private Sub DataGridEmployeeTimeOffStatus()
        Try
            dtEmployeeTimeOffStatus = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatusDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString(), "", 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", strFieldEmployeeTimeOffStatus, strJoinEmployeeTimeOffStatus)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        grdEmployeeTimeOffStatus.DataSource = dtEmployeeTimeOffStatus
        grdEmployeeTimeOffStatus.DataBind()
        If dtEmployeeTimeOffStatus.Rows.Count <= 0 Then
            lblNoRecordMessageStatus.Visible = True
            lblNoRecordMessageStatus.Text = "<br/>(No Employee Time Off Status found)"
        Else
            lblNoRecordMessageStatus.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Re-fetches the balance table and applies the sort stored by
    ''' grdEmployeeTimeOffStatus_Sorting. It uses its own ViewState keys, so it is independent of
    ''' the main grid's sort.
    ''' </summary>
    Private Function BindGridEmployeeTimeOffStatus() As DataView
        Dim dvTarget As New DataView
        Try
            dtEmployeeTimeOffStatus = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatusDataTable(True, "", Session("ses_objEmployee").EmployeeId.ToString(), "", 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", strFieldEmployeeTimeOffStatus, strJoinEmployeeTimeOffStatus)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        If Not ViewState("sortExprTimeOffStatus") Is Nothing Then
            dvTarget = New DataView
            dvTarget.Table = dtEmployeeTimeOffStatus
            ' Sort string is column plus direction, for example "Available" & " DESC" gives
            ' "Available DESC".
            dvTarget.Sort = ViewState("sortExprTimeOffStatus") & ViewState("sortExprTypeTimeOffStatus")
        Else
            dvTarget = dtEmployeeTimeOffStatus.DefaultView
        End If

        Return dvTarget
    End Function
    ''' <summary>
    ''' Paging re-fetches through the unfiltered BindGrid. Any search filter is dropped, the search
    ''' box is cleared to match, and the edit form is reset because the selected row may no longer
    ''' be on the page.
    ''' </summary>
    Private Sub Grd_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles Grd.PageIndexChanging
        Grd.PageIndex = e.NewPageIndex
        Grd.DataSource = BindGrid()
        Grd.DataBind()
        ClearValue()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' IDExpr is set before the dropdowns are rebuilt, so they are filled with the empty-string
    ''' filter argument. SetValue then selects the record's own type and project in them.
    ''' </summary>
    Private Sub Grd_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles Grd.SelectedIndexChanging
        ViewState("IDExpr") = Grd.DataKeys(e.NewSelectedIndex).Value.ToString
        TimeOffTypeDropDown()
        ProjectDropDown()
        SetValue(Grd.DataKeys(e.NewSelectedIndex).Value.ToString)
        upAddIn.Visible = True
        txtSearch.Text = ""
    End Sub
    ''' <summary>
    ''' Clicking the current sort column flips ASC and DESC. Clicking a different column starts at
    ''' ASC. For example, clicking StartDate twice gives "StartDate ASC" and then "StartDate DESC".
    ''' </summary>
    Private Sub Grd_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles Grd.Sorting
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
    ''' Re-fetches the employee's rows and returns a DataView sorted by the ViewState sort when one
    ''' exists, otherwise the table's default view.
    ''' </summary>
    Private Function BindGrid() As DataView
        Dim dvTarget As New DataView
        Try
            dt = objEmployeeTimeOffs.GetEmployeeTimeOffDataTable(True, "", "", #1/1/1900#, #1/1/1900#, 0, 0, "", Session("ses_objEmployee").EmployeeId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), #1/1/1900#, "", "", "", "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If Not ViewState("sortExpr") Is Nothing Then
            dvTarget = New DataView
            dvTarget.Table = dt
            dvTarget.Sort = ViewState("sortExpr") & ViewState("sortExprType")
        Else
            dvTarget = dt.DefaultView
        End If

        Return dvTarget
    End Function

    ''' <summary>
    ''' Search variant. It fetches the same rows and builds a RowFilter matching the text against
    ''' description, type name, start date, end date and status name with LIKE, and against HoursOff
    ''' as a number. Any stored sort is cleared.
    ''' </summary>
    Private Function BindGrid(ByVal strSearch As String) As DataView
        Dim dvTarget As New DataView
        Try
            dt = objEmployeeTimeOffs.GetEmployeeTimeOffDataTable(True, "", "", #1/1/1900#, #1/1/1900#, 0, 0, "", Session("ses_objEmployee").EmployeeId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), #1/1/1900#, "", "", "", "", "", "", "", "", strField, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        dvTarget = New DataView
        dvTarget.Table = dt
        dvTarget.Sort = String.Empty
        Dim strNewSearch = strSearch
        Dim objNonDigits As Regex = New Regex("[^0-9]")
        ' Strips every non-digit to make a number for the HoursOff test. For example, "8 hrs"
        ' gives 8 and "7.5" gives 75. Text with no digits fails TryParse and leaves 0, so the
        ' filter then also matches rows with zero hours.
        strNewSearch = objNonDigits.Replace(strNewSearch, "")
        Dim intNumeric As Integer
        Integer.TryParse(strNewSearch, intNumeric)
        ' Doubles single quotes so search text can sit inside the quoted LIKE literals of the
        ' RowFilter expression. For example, O'Neil becomes O''Neil.
        Dim strSafeSearch As String = strSearch.Replace("'", "''")
        dvTarget.RowFilter = "Description LIKE '%" & strSafeSearch & "%' Or TimeOffTypeName LIKE '%" & strSafeSearch & "%' " &
             " Or HoursOff in (" & intNumeric & ") " & " Or StartDate LIKE '%" & strSafeSearch & "%' Or EndDate LIKE '%" & strSafeSearch & "%' Or " &
             " StatusName LIKE '%" & strSafeSearch & "%'"
        Return dvTarget
    End Function

    ''' <summary>
    ''' Resets the form to add mode. It blanks the inputs, restores the default status, clears the
    ''' grid selection and IDExpr, and shows only the Save and Save More buttons.
    ''' </summary>
    Private Sub ClearValue()
        ddTimeOffType.SelectedIndex = -1
        txtStartDate.Text = ""
        txtEndDate.Text = ""
        txtDayOff.Text = ""
        txtHoursOff.Text = ""
        txtDescription.Text = ""
        ddStatus.SelectedValue = "35dcbd01-8b93-4cfa-9039-8d38370c869a"
        Grd.SelectedIndex = -1
        ViewState("IDExpr") = Nothing
        imgSave.Visible = True
        btnSaveMore.Visible = True
        imgDelete.Visible = False
        imgupdate.Visible = False
        btnUnSubmit.Visible = False
        btnSubmit.Visible = False
    End Sub

    ''' <summary>
    ''' Loads a record into the form and sets which action buttons show, based on the record's
    ''' status. It stops the response when the record belongs to a different account than the
    ''' session's.
    ''' </summary>
    Private Sub SetValue(ByVal strID As String)
        Try
            objEmployeeTimeOff = objEmployeeTimeOffs.GetById(strID)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        If objEmployeeTimeOff.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        SetTimeOffTypeDropdown()
        ' 1/1/1900 is the "no date" value that GetValuse stores for a blank box; it is shown as
        ' blank here so the two stay in step.
        txtStartDate.Text = IIf(objEmployeeTimeOff.StartDate = #1/1/1900#, "", objEmployeeTimeOff.StartDate.ToShortDateString())
        txtEndDate.Text = IIf(objEmployeeTimeOff.EndDate = #1/1/1900#, "", objEmployeeTimeOff.EndDate.ToShortDateString())
        txtDayOff.Text = IIf(objEmployeeTimeOff.DayOff = 0, "", objEmployeeTimeOff.DayOff)
        txtHoursOff.Text = IIf(objEmployeeTimeOff.HoursOff = 0, "", objEmployeeTimeOff.HoursOff)
        txtDescription.Text = objEmployeeTimeOff.Description.ToString()
        ddProjectName.SelectedValue = objEmployeeTimeOff.ProjectId.ToString()
        SetValuesStatus(objEmployeeTimeOff.StatusId.ToString())
        ' Status set by btnSubmit_Click. Only UnSubmit is offered, so the request can be withdrawn
        ' but not edited.
        If objEmployeeTimeOff.StatusId.ToString = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5" Then
            btnUnSubmit.Visible = True
            imgSave.Visible = False
            btnSaveMore.Visible = False
            imgDelete.Visible = False
            imgupdate.Visible = False
            btnSubmit.Visible = False
        ElseIf objEmployeeTimeOff.StatusId.ToString = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then
            btnUnSubmit.Visible = False
            btnSubmit.Visible = False
            imgSave.Visible = False
            btnSaveMore.Visible = False
            imgDelete.Visible = False
            imgupdate.Visible = False
        ElseIf objEmployeeTimeOff.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objEmployeeTimeOff.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
            imgSave.Visible = False
            btnSaveMore.Visible = False
            imgDelete.Visible = True
            imgupdate.Visible = True
            btnUnSubmit.Visible = False
            btnSubmit.Visible = True
        End If
        ' JavaScriptStringEncode escapes quotes and other special characters in the description so
        ' it cannot end the confirm() string early.
        imgDelete.Attributes("onclick") = "javascript:return confirm('Delete EmployeeTimeOff named " & HttpUtility.JavaScriptStringEncode(objEmployeeTimeOff.Description) & " ?')"
    End Sub

    ''' <summary>
    ''' An empty search box rebinds with the stored sort; otherwise the filtered view is used.
    ''' Either way the edit form is reset afterwards.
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
        Dim CmingFromApproval As String = ""

        CmingFromApproval = Request.QueryString("Approval")
        If CmingFromApproval <> "" Then
            Response.Redirect("EmployeeTimeOffApproval.aspx")
        Else
            Response.Redirect("Dashboard.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Reloads the stored record first, so fields not on the form keep their stored values.
    ''' GetValuse then overlays the form values before saving, and the form is closed and the grid
    ''' refreshed.
    ''' </summary>
    Private Sub imgupdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgupdate.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objEmployeeTimeOff = objEmployeeTimeOffs.GetById(ViewState("IDExpr").ToString)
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

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ClearValue()
        upAddIn.Visible = False
    End Sub
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ClearValue()
        upAddIn.Visible = True
    End Sub
    ''' <summary>
    ''' Deletion sets the record's status to a fixed GUID through SetStatusGUID and saves it.
    ''' DeleteApprovalRecord then gives the request's approval rows that same status.
    ''' </summary>
    Private Sub imgDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgDelete.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objEmployeeTimeOff = objEmployeeTimeOffs.SetStatusGUID(ViewState("IDExpr").ToString(), "30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            DeleteApprovalRecord(objEmployeeTimeOff)
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
            Grd.Focus()
        End If
    End Sub
    ''' <summary>
    ''' After the first save, IDExpr holds the new id, so Submit and later Update act on this
    ''' record. Save More is hidden to avoid saving the same form as a second new request.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgSave.Click
        GetValuse()
        SaveValues()
        ViewState("IDExpr") = objEmployeeTimeOff.EmployeeTimeOffId
        btnSubmit.Visible = True
        btnSaveMore.Visible = False
        DataGrid()
        Grd.Focus()
        DataGridEmployeeTimeOffStatus()
    End Sub
    ''' <summary>
    ''' Saves and resets the form for another new request. The dropdowns are rebuilt after
    ''' ClearValue has cleared IDExpr, so they use the fixed-GUID filter again.
    ''' </summary>
    Private Sub btnSaveMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveMore.Click
        GetValuse()
        SaveValues()
        ClearValue()
        DataGrid()
        DataGridEmployeeTimeOffStatus()
        TimeOffTypeDropDown()
        ProjectDropDown()
    End Sub
    ''' <summary>
    ''' Copies the form into objEmployeeTimeOff. Existing records get an id and modification stamps;
    ''' new ones get status, status-change date and creation stamps. All timestamps are converted
    ''' into the session employee's time zone. Fields from the account, form and session are set in
    ''' both cases.
    ''' </summary>
    Private Sub GetValuse(Optional ByVal bEdit As Boolean = False)
        If ViewState("IDExpr") IsNot Nothing Then
            objEmployeeTimeOff.EmployeeTimeOffId = New Guid(ViewState("IDExpr").ToString())
            ' SetStatusGUID returns a replacement object, so the status change must happen before
            ' the assignments below. Those assignments then write the form values onto the
            ' returned object.
            If objEmployeeTimeOff.StatusId <> New Guid(ddStatus.SelectedItem.Value) Then
                objEmployeeTimeOff = objEmployeeTimeOffs.SetStatusGUID(ViewState("IDExpr").ToString(), ddStatus.SelectedItem.Value)
            End If
            objEmployeeTimeOff.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmployeeTimeOff.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
        Else
            objEmployeeTimeOff.StatusId = New Guid(ddStatus.SelectedItem.Value)
            objEmployeeTimeOff.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmployeeTimeOff.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
            objEmployeeTimeOff.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objEmployeeTimeOff.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString())
        objEmployeeTimeOff.ProjectId = New Guid(ddProjectName.SelectedValue.ToString())
        objEmployeeTimeOff.TimeOffTypeId = DropDownValue(ddTimeOffType)
        ' IIf evaluates both branches and returns Object; the text is converted to a date on
        ' assignment. A blank box stores 1/1/1900, which SetValue shows as blank again.
        objEmployeeTimeOff.StartDate = IIf(txtStartDate.Text = "", #1/1/1900#, txtStartDate.Text)
        objEmployeeTimeOff.EndDate = IIf(txtEndDate.Text = "", #1/1/1900#, txtEndDate.Text)
        ' Blank day or hour boxes store 0, which SetValue also shows as blank.
        objEmployeeTimeOff.DayOff = IIf(txtDayOff.Text = "", 0, txtDayOff.Text)
        objEmployeeTimeOff.HoursOff = IIf(txtHoursOff.Text = "", 0, txtHoursOff.Text)
        objEmployeeTimeOff.Description = txtDescription.Text.ToString()
        objEmployeeTimeOff.EmployeeId = Session("ses_objEmployee").EmployeeId
        objEmployeeTimeOff.TimeOffPolicyId = Session("ses_objEmployee").EmployeeTimeOffPolicyId
        objEmployeeTimeOff.IsTimesheet = False
    End Sub
    ''' <summary>
    ''' Saves objEmployeeTimeOff and keeps the returned object. New requests whose type does not
    ''' require a request get the auto status before saving and have their balance reduced after.
    ''' Only TTS.TSException is caught here; other exceptions propagate to the caller.
    ''' </summary>
    Private Sub SaveValues()
        Try
            ' bNew is taken before Save so the check after Save still reflects whether the record
            ' was new when this call began.
            Dim bNew As Boolean = (objEmployeeTimeOff.EmployeeTimeOffId = Nothing)
            If bNew AndAlso objEmployeeTimeOff.TimeOffType().IsRequestRequired = False Then
                objEmployeeTimeOff.StatusId = Guid.Parse("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
            End If
            objEmployeeTimeOff = objEmployeeTimeOffs.Save(objEmployeeTimeOff, True, True)
            If bNew AndAlso objEmployeeTimeOff.TimeOffType().IsRequestRequired = False Then
                UpdateEmployeeTimeOffStatus(objEmployeeTimeOff)
            End If
            DataGrid()
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the request's HoursOff to Consumed and subtracts it from Available on every balance row
    ''' for the same employee, type and account. This parameter shadows the page field of the same
    ''' name.
    ''' </summary>
    Private Sub UpdateEmployeeTimeOffStatus(objEmployeeTimeOff As TTS.EmployeeTimeOff)
        Dim objEmployeeTimeOffStatuss As New TTS.EmployeeTimeOffStatuss
        Dim arEmployeeTimeOff As New ArrayList
        Try
            arEmployeeTimeOff = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatuss(True, "", objEmployeeTimeOff.EmployeeId.ToString(), objEmployeeTimeOff.TimeOffTypeId.ToString(),
                                                                                    0, 0, 0, "", #1/1/1900#, #1/1/1900#, "",
                                                                                    #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")
            For Each objEmployeeTimeOffStatus As TTS.EmployeeTimeOffStatus In arEmployeeTimeOff
                ' Convert.ToInt32 rounds to a whole number. For example, Consumed 10 plus 3.5
                ' hours gives 13.5, which is stored as 14.
                objEmployeeTimeOffStatus.Consumed = Convert.ToInt32(objEmployeeTimeOffStatus.Consumed + objEmployeeTimeOff.HoursOff)
                objEmployeeTimeOffStatus.Available = Convert.ToInt32(objEmployeeTimeOffStatus.Available - objEmployeeTimeOff.HoursOff)
                objEmployeeTimeOffStatuss.Save(objEmployeeTimeOffStatus, False)
            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the selected item's value as a Guid, or the empty Guid when the list has no items.
    ''' That avoids reading SelectedItem on an empty list.
    ''' </summary>
    Private Function DropDownValue(ByRef dd As DropDownList) As Guid
        DropDownValue = Nothing
        If dd.Items.Count > 0 Then
            DropDownValue = New Guid(dd.SelectedItem.Value)
        End If
    End Function
    ''' <summary>
    ''' Renders the export columns through a throw-away DataGrid into HTML and sends it as a .doc
    ''' attachment. Response.End stops the rest of the page from rendering into the file.
    ''' </summary>
    Private Sub btnWord_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnWord.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/vnd.ms-word "

        resp.AddHeader("content-disposition", "attachment;filename=GridViewExport.doc")

        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim DataGrid As New DataGrid()

                Try
                    DataGrid.DataSource = objEmployeeTimeOffs.GetEmployeeTimeOffDataTable(True, "", "", #1/1/1900#, #1/1/1900#, 0, 0, "", Session("ses_objEmployee").EmployeeId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), #1/1/1900#, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    resp.Redirect("ErrorPage.aspx")
                End Try

                DataGrid.DataBind()
                DataGrid.RenderControl(hw)
                resp.Write(sw.ToString())
                resp.End()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same HTML rendering as the Word export, served with the Excel content type and a .xls
    ''' filename.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExcel.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/vnd.ms-excel"
        resp.AddHeader("Content-Disposition", "attachment;filename=GridViewExport.xls")


        Using sw As New System.IO.StringWriter()
            Using hw As New System.Web.UI.HtmlTextWriter(sw)
                Dim DataGrid As New DataGrid()
                Try
                    DataGrid.DataSource = objEmployeeTimeOffs.GetEmployeeTimeOffDataTable(True, "", "", #1/1/1900#, #1/1/1900#, 0, 0, "", Session("ses_objEmployee").EmployeeId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), #1/1/1900#, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    resp.Redirect("ErrorPage.aspx")
                End Try

                DataGrid.DataBind()

                DataGrid.RenderControl(hw)
                resp.Write(sw.ToString())
                resp.End()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Renders the export grid to HTML, then HTMLWorker parses it into an A4 iTextSharp document.
    ''' PdfWriter streams it straight to the response, with 10-point margins on all sides except a
    ''' zero bottom margin.
    ''' </summary>
    Private Sub btnPDF_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPDF.Click
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        resp.Clear()
        resp.Charset = ""
        resp.ContentType = "application/pdf"
        resp.AddHeader("content-disposition", "attachment;filename=GridViewExport.pdf")


        Using sw As New System.IO.StringWriter()
            Using hw As New HtmlTextWriter(sw)
                Dim Grid As New DataGrid()

                Try
                    Grid.DataSource = objEmployeeTimeOffs.GetEmployeeTimeOffDataTable(True, "", "", #1/1/1900#, #1/1/1900#, 0, 0, "", Session("ses_objEmployee").EmployeeId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), #1/1/1900#, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    resp.Redirect("ErrorPage.aspx")
                End Try

                Grid.DataBind()
                Grid.RenderControl(hw)

                Dim sr As New StringReader(sw.ToString())
                Dim pdfDoc As New Document(iTextSharp.text.PageSize.A4, 10.0F, 10.0F, 10.0F, 0.0F)
                Dim htmlparser As New HTMLWorker(pdfDoc)
                ' The writer must be attached before Open, and Close finishes the PDF on the
                ' output stream. Flush and End then send it and stop page rendering.
                PdfWriter.GetInstance(pdfDoc, resp.OutputStream)
                pdfDoc.Open()
                htmlparser.Parse(sr)
                pdfDoc.Close()
                resp.Flush()
                resp.End()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Writes the export columns as CSV. The header row holds bare column names; every data value
    ''' is wrapped in double quotes with embedded quotes doubled. Each field, the last included, is
    ''' followed by a comma, and lines end in CR LF.
    ''' </summary>
    Private Sub btnCSV_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCSV.Click
        Response.Clear()
        Response.Buffer = True
        Response.AddHeader("content-disposition", "attachment;filename=GridViewExport.csv")
        Response.Charset = ""
        Response.ContentType = "application/text "
        Dim dtDataTable As New DataTable
        Dim sb As New StringBuilder()
        Try
            dtDataTable = objEmployeeTimeOffs.GetEmployeeTimeOffDataTable(True, "", "", #1/1/1900#, #1/1/1900#, 0, 0, "", Session("ses_objEmployee").EmployeeId.ToString(), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), #1/1/1900#, "", "", "", "", "", "", "", "", strFieldWithoutId, strJoin)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For k As Integer = 0 To dtDataTable.Columns.Count - 1
            'add separator
            sb.Append(dtDataTable.Columns(k).ColumnName + ","c)
        Next
        'append new line
        sb.Append(vbCr & vbLf)
        For i As Integer = 0 To dtDataTable.Rows.Count - 1
            For k As Integer = 0 To dtDataTable.Columns.Count - 1
                'add separator
                sb.Append("""" & dtDataTable.Rows(i)(k).ToString().Replace("""", """""") & """,")
            Next
            'append new line
            sb.Append(vbCr & vbLf)
        Next
        Response.Output.Write(sb.ToString())
        Response.Flush()
        Response.[End]()

    End Sub

    ''' <summary>
    ''' Sets the status that SetValue treats as submitted, stamps SubmittedDate in the employee's
    ''' time zone, and saves. It then rebuilds the approval rows, which also sends the approver
    ''' emails.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubmit.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objEmployeeTimeOff = objEmployeeTimeOffs.SetStatusGUID(ViewState("IDExpr").ToString(), "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            objEmployeeTimeOff.SubmittedDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            SaveValues()
            SaveEmployeeTimeOffApproval(objEmployeeTimeOff)
            ClearValue()
            upAddIn.Visible = False
            DataGrid()
        End If
    End Sub
    ''' <summary>
    ''' Sends the approval-pending email only when that template's notification is enabled for the
    ''' account. The template values are built by string concatenation, so the dates and hours are
    ''' formatted by the current culture.
    ''' </summary>
    Private Sub SendEmailApprovalPending(gudEmployeeId As Guid, strFullName As String, dtStartDate As Date, dtEndDate As Date, dcHoursOff As Decimal)
        Dim objEmailNotificationAccounts As New TTS.EmailNotificationAccounts
        If objEmailNotificationAccounts.IsEmailNotificationSend("85cd9c99-b0f7-490d-90c3-18723c5420a3", Session("ses_objEmployee").AccountId.ToString) = True Then
            Try
                Dim objOutgoingMessage As New OutgoingMessage
                Dim strParameter As String = "<Parameter>"

                objOutgoingMessage.EmailTemplateId = New Guid("85cd9c99-b0f7-490d-90c3-18723c5420a3")
                objOutgoingMessage.RecipientId = gudEmployeeId
                objOutgoingMessage.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                strParameter += "<FullName>" & strFullName & "</FullName>"
                strParameter += "<Name>" & Session("ses_objEmployee").FullName & "</Name>"
                strParameter += "<From>" & dtStartDate & "</From>"
                strParameter += "<To>" & dtEndDate & "</To>"
                strParameter += "<Hours>" & dcHoursOff & "</Hours>"
                objOutgoingMessage.ParameterString = strParameter & "</Parameter>"
                eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString(), False, "", False)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns the request to the default editable status and saves. Its approval rows are then
    ''' given the deleted status, and SetValue reloads the form so Update, Delete and Submit show
    ''' again.
    ''' </summary>
    Private Sub btnUnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUnSubmit.Click
        If ViewState("IDExpr") IsNot Nothing Then
            Try
                objEmployeeTimeOff = objEmployeeTimeOffs.SetStatusGUID(ViewState("IDExpr").ToString(), "35dcbd01-8b93-4cfa-9039-8d38370c869a")
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            SaveValues()
            DeleteApprovalRecord(objEmployeeTimeOff)
            SetValue(ViewState("IDExpr"))
        End If
    End Sub
    ''' <summary>
    ''' Fills hours as eight per day; for example 2 days gives 16 hours. CInt needs numeric text in
    ''' the day box.
    ''' </summary>
    Private Sub txtDayOff_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDayOff.TextChanged
        txtHoursOff.Text = If(txtDayOff.Text = "", "", CStr(CInt(txtDayOff.Text.ToString()) * 8))
    End Sub
    ''' <summary>
    ''' Returns True when at least one approval row was saved. It first marks any earlier approval
    ''' rows as deleted, so repeat submissions do not leave old approvers active. It then creates
    ''' one pending row per approval step of the employee's approval type, keeping each step's
    ''' SequenceOrder.
    ''' </summary>
    Private Function SaveEmployeeTimeOffApproval(objEmployeeTimeOff As TTS.EmployeeTimeOff) As Boolean
        SaveEmployeeTimeOffApproval = False
        DeleteApprovalRecord(objEmployeeTimeOff)
        Try
            Dim objApprovalDetials As New TTS.ApprovalDetials
            Dim arApprovalDetials As New ArrayList
            arApprovalDetials = objApprovalDetials.GetApprovalDetials(True, "", objEmployeeTimeOff.Employee().TimeOffApprovalTypeId.ToString(), "", "", "", 0, "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", objEmployeeTimeOff.AccountId.ToString(), "", "", "", "", "", "")

            For Each objApprovalDetial As TTS.ApprovalDetial In arApprovalDetials
                Dim objEmployeeTimeOffAproval As New TTS.EmployeeTimeOffAproval
                objEmployeeTimeOffAproval.AccountId = Session("ses_objEmployee").AccountId
                objEmployeeTimeOffAproval.CreatedById = Session("ses_objEmployee").EmployeeId
                objEmployeeTimeOffAproval.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objEmployeeTimeOffAproval.EmployeeTimeOffId = objEmployeeTimeOff.EmployeeTimeOffId
                objEmployeeTimeOffAproval.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objEmployeeTimeOffAproval.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objEmployeeTimeOffAproval.SequenceOrder = objApprovalDetial.SequenceOrder

                ' The approver comes from the step's approval type. If no case matches,
                ' ApprovedById keeps its default value, and the check below skips that step.
                Select Case objApprovalDetial.ApprovalTypeId.ToString
                    Case "2fc7a72f-3c2e-4839-94b4-a9852bbbe776"
                        objEmployeeTimeOffAproval.ApprovedById = objApprovalDetial.ApprovalbyClientEmployee
                    Case "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3"
                        objEmployeeTimeOffAproval.ApprovedById = objApprovalDetial.ApprovalBySpecficEmployee
                    Case "b626ac64-a426-47b6-b119-b73d3a57c36d"
                        objEmployeeTimeOffAproval.ApprovedById = objEmployeeTimeOff.Employee().EmployeeManagerId
                End Select
                ' Steps with no approver (the empty Guid) are skipped, so no row is saved and no
                ' email is sent for them.
                If objEmployeeTimeOffAproval.ApprovedById.ToString <> "00000000-0000-0000-0000-000000000000" Then
                    objEmployeeTimeOffAprovals.Save(objEmployeeTimeOffAproval, False)
                    SendEmailApprovalPending(objEmployeeTimeOffAproval.ApprovedById, objEmployeeTimeOffAproval.ApprovedBy().FullName, objEmployeeTimeOff.StartDate, objEmployeeTimeOff.EndDate, objEmployeeTimeOff.HoursOff)
                    SaveEmployeeTimeOffApproval = True
                End If
            Next

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Function
    ''' <summary>
    ''' Does not remove approval rows. It sets each of the request's approval rows to the fixed
    ''' deleted-status GUID, stamps the change time and saves it.
    ''' </summary>
    Private Sub DeleteApprovalRecord(objEmployeeTimeOff As TTS.EmployeeTimeOff)
        Dim arEmployeeTimeOffAprovals As New ArrayList
        Try
            arEmployeeTimeOffAprovals = objEmployeeTimeOffAprovals.GetEmployeeTimeOffAprovals(True, "", objEmployeeTimeOff.EmployeeTimeOffId.ToString(), "", #1/1/1900#, "", #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objEmployeeTimeOff.AccountId.ToString(), "", "", "", "", "", 0)
            For Each EmployeeTimeOffAprovals As TTS.EmployeeTimeOffAproval In arEmployeeTimeOffAprovals
                EmployeeTimeOffAprovals.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                EmployeeTimeOffAprovals.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objEmployeeTimeOffAprovals.Save(EmployeeTimeOffAprovals, False)
            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    Protected Sub txtStartDate_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If txtEndDate.Text <> "" Then
            Dim dateStartDate = CDate(txtEndDate.Text)
            Dim dateEndDate = CDate(txtStartDate.Text)
            ' Day count includes both ends. For example, start on the 3rd and end on the 5th gives
            ' 2 + 1 = 3 days and 24 hours.
            txtDayOff.Text = CStr((dateStartDate - dateEndDate).TotalDays + 1)
            txtHoursOff.Text = CInt(txtDayOff.Text.ToString()) * 8
        End If
    End Sub
    Public Sub CheckForRole()

    End Sub
    ''' <summary>
    ''' Recomputes days and hours once both dates are filled, in the same way as the start-date
    ''' handler.
    ''' </summary>
    Protected Sub txtEndDate_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If txtStartDate.Text <> "" Then
            Dim dateEndDate = CDate(txtEndDate.Text)
            Dim dateStartDate = CDate(txtStartDate.Text)
            txtDayOff.Text = CStr((dateEndDate - dateStartDate).TotalDays + 1)
            txtHoursOff.Text = CInt(txtDayOff.Text.ToString()) * 8
        End If
    End Sub

    ''' <summary>
    ''' Same ASC/DESC toggle as Grd_Sorting, but with its own ViewState keys, so the two grids keep
    ''' separate sort states.
    ''' </summary>
    Private Sub grdEmployeeTimeOffStatus_Sorting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSortEventArgs) Handles grdEmployeeTimeOffStatus.Sorting
        If ViewState("sortExprTimeOffStatus") = e.SortExpression Then
            If Not ViewState("sortExprTypeTimeOffStatus") Is Nothing Then
                If ViewState("sortExprTypeTimeOffStatus") = " DESC" Then
                    ViewState("sortExprTypeTimeOffStatus") = " ASC"
                ElseIf ViewState("sortExprTypeTimeOffStatus") = " ASC" Then
                    ViewState("sortExprTypeTimeOffStatus") = " DESC"
                End If
            End If
        Else
            ViewState("sortExprTypeTimeOffStatus") = " ASC"
        End If
        ViewState("sortExprTimeOffStatus") = e.SortExpression

        grdEmployeeTimeOffStatus.DataSource = BindGridEmployeeTimeOffStatus()
        grdEmployeeTimeOffStatus.DataBind()
    End Sub


End Class
