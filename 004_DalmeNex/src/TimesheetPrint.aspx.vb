Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TimesheetPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the account's general preferences once Page_Load replaces it with the lookup result.
    ''' Its Logo decides whether the company logo image is shown, and its AccountId goes into that
    ''' image's URL.
    ''' </summary>
    Public GeneralPreferences As New TTS.GeneralPreferences
    ''' <summary>
    ''' Lookup object only: Page_Load calls its GetById with the session account id to get the
    ''' GeneralPreferences instance.
    ''' </summary>
    Dim GeneralPreferencess As New TTS.GeneralPreferencess

    ''' <summary>
    ''' The timesheet being printed, loaded in Page_Load. SetHeader reads its StartDate to label the
    ''' day columns, and SetValue reads its employee, period and totals, so it must be loaded before
    ''' SetHeader runs.
    ''' </summary>
    Dim objTimesheet As New TTS.Timesheet
    Dim objTimesheets As New TTS.Timesheets
    Dim objTimesheetDetail As New TTS.TimesheetDetail
    ''' <summary>
    ''' Used in two ways: DataGrid calls it to query the detail rows bound to the grid, and
    ''' SetValueDetail calls it per row to load the full detail object by id.
    ''' </summary>
    Dim objTimesheetDetails As New TTS.TimesheetDetails

    ''' <summary>
    ''' Display flags for the account. They decide which grid columns are hidden, which name labels
    ''' are filled, how the total row is laid out, and whether clock times and percentages appear.
    ''' </summary>
    Public objTimesheetSetup As New TTS.TimesheetSetup
    Public objTimesheetSetups As New TTS.TimesheetSetups

    ''' <summary>
    ''' Query object shared by SetValueDetail (times of one detail row) and FillGridComments (all
    ''' times of the timesheet).
    ''' </summary>
    Dim objTimesheetDetailTimes As New TTS.TimesheetDetailTimes

    ''' <summary>
    ''' Taken from the session employee. Its TimesheetPeriodTypeId is compared with a fixed id in
    ''' Page_Load and SetHeader to choose between 7 and 14 day columns.
    ''' </summary>
    Dim objWorkingDayType As New TTS.WorkingDayType

    ''' <summary>
    ''' Read from the query string on every request, including postbacks, because Page_Load runs
    ''' before button handlers. It feeds the lookups, the navigation links and the back redirect.
    ''' </summary>
    Dim strTimesheetId As String = ""

    Public objOrganization As New Organization
    Public objOrganizations As New Organizations

    Dim objEmployeePic As New TTS.EmployeePic
    Dim objEmployeesPics As New TTS.EmployeePics

    Dim bSetStatusEnabeDisable As Boolean = True

    ''' <summary>
    ''' Receives the detail rows plus one appended blank row in DataGrid. Inside SetValueDetail a
    ''' loop variable with the same name hides this field.
    ''' </summary>
    Dim dt As New DataTable

    ''' <summary>
    ''' Column list handed to the detail query. The aliased StatusName comes from the table joined
    ''' in strJoin.
    ''' </summary>
    Dim strField() As String = New String() {"tblTimesheetDetail.TimesheetDetailId",
                                             "tblTimesheetDetail.TimesheetId",
                                             "tblTimesheetDetail.ClientId", "tblTimesheetDetail.ProjectId",
                                             "tblTimesheetDetail.TaskId", "tblTimesheetDetail.CostCenterId",
                                             "tblTimesheetDetail.WorkTypeId", "tblTimesheetDetail.AbsenceTypeId", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' A LEFT OUTER JOIN keeps detail rows whose StatusId has no matching status row; StatusName is
    ''' then null for them.
    ''' </summary>
    Dim strJoin() As String = New String() {" LEFT OUTER JOIN tblStatus on tblTimesheetDetail.StatusId = tblStatus.StatusId"}
    ''' <summary>
    ''' Number of day columns in use, 7 by default and 14 for the matching period type.
    ''' HidePercentage and SetValueDetail loop from 1 to this value, so it must be set before
    ''' SetHeader runs.
    ''' </summary>
    Dim Days As Integer = 7

#Region "Page_Load"

    ''' <summary>
    ''' Order matters: it first checks access, then loads the setup, timesheet, preferences and
    ''' organization that SetHeader and its callees read. Only after that does it set headers, bind
    ''' the grid and fill the comments.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load


        ' With no logged-in object in the session, the user is sent to the login page.
        ' Response.End stops the rest of Page_Load from running against a missing session.
        If Session.Item("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        ' Missing and empty ids are treated alike, because VB string equality treats Nothing as
        ' equal to an empty string.
        strTimesheetId = Request.QueryString("TimesheetId")

        ' A request without an id gets a plain message, and the response ends before any lookup
        ' runs.
        If strTimesheetId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If


        ' A separate lookup used only for the account check and for the creator id used by the
        ' signature. The same record is loaded again into objTimesheet below.
        Dim currentTimesheet As New TTS.Timesheet
        Dim timesheetList As New Timesheets

        currentTimesheet = timesheetList.GetById(strTimesheetId)
        ' The timesheet's AccountId must equal the AccountId of the session employee, which is
        ' read late-bound and parsed into a Guid. Otherwise the page writes a refusal and ends.
        If currentTimesheet.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Sets file privileges and the page header through the master tag controls before any data
        ' is shown.
        LoadTag()

        objWorkingDayType = Session("ses_objEmployee").WorkingDayType

        ' Setup, preferences and organization are all looked up by the session employee's
        ' AccountId, not by anything on the timesheet.
        objTimesheetSetup = objTimesheetSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        objTimesheet = objTimesheets.GetById(strTimesheetId)

        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        objOrganization = objOrganizations.GetById(Session("ses_objEmployee").AccountId.ToString)


        ' When the period type id equals this fixed value, Days becomes 14. This widens the loops
        ' in HidePercentage and SetValueDetail, and SetHeader makes the same check to label seven
        ' more columns.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then

            Days = 14

        End If

        ' The signature belongs to the timesheet's creator, not the session user, so the pic
        ' record is looked up by CreatedById.
        objEmployeePic = objEmployeesPics.GetById(currentTimesheet.CreatedById.ToString)

        ' If the creator has a stored signature, the image points at a handler that serves it by
        ' that id. Otherwise the image control is hidden, so nothing broken renders.
        If Not objEmployeePic.Signature Is Nothing Then
            imgSig.ImageUrl = "GetElectronicSignature.ashx?ID=" & currentTimesheet.CreatedById.ToString
        Else
            imgSig.Visible = False
        End If


        ' Same pattern for the company logo: it is served by handler when present and hidden when
        ' the preferences have none.
        If Not GeneralPreferences.Logo Is Nothing Then
            img.ImageUrl = "ShowCompanyLogo.ashx?ID=" & GeneralPreferences.AccountId.ToString
        Else
            img.Visible = False
        End If

        ' Emits a client call to setupResponsiveTables. Registering under a type and key means a
        ' second registration with the same pair on one page is ignored.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)

        ' FindControl returns a plain Control; it is converted implicitly to the tag type. The two
        ' links lead back to the editable timesheet and to this print view for the same id.
        Dim tagNav As NavigationTag = Page.FindControl("tagNavigation")
        With tagNav
            .AddLink("Timesheet", "Timesheet.aspx?TimesheetId=" & strTimesheetId)
            .AddLink("Timesheet Print", "TimesheetPrint.aspx?TimesheetId=" & strTimesheetId)
        End With

        ' Marks the menu entry that is highlighted while this page is shown.
        Dim tagMenu As MenuTag = Page.FindControl("tagMenu")
        With tagMenu
            .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            .strMenuItem = "My Timesheet"
        End With


        ' SetHeader also binds and fills the main grid through DataGrid. FillGridComments then
        ' binds the second grid independently.
        SetHeader()
        FillGridComments()
        ' Printing happens entirely in the browser; clicking the button opens the print dialog and
        ' posts nothing back.
        btnPrint.Attributes("onclick") = "window.print(); "

    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Column 1 holds the client, column 4 the cost center and column 5 the work type. Each is
    ''' hidden when its setup flag is off. The day columns start at index 6.
    ''' </summary>
    Private Sub HideCertainColumns()

        If objTimesheetSetup.ShowClientinTimesheet = False Then
            Grd.Columns(1).Visible = False
        End If

        If objTimesheetSetup.ShowWorkTypeinTimeSheet = False Then
            Grd.Columns(5).Visible = False
        End If

        If objTimesheetSetup.ShowCostCenterinTimeSheet = False Then
            Grd.Columns(4).Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Both controls are found by id on the page, so the page must contain tagStartTags and
    ''' tagHeader, or these calls fail on a null reference.
    ''' </summary>
    Private Sub LoadTag()

        Dim tagStartTags As StartTags = Page.FindControl("tagStartTags")
        tagStartTags.SetFilePrivileges()

        Dim tagHead As HeaderTag = Page.FindControl("tagHeader")
        tagHead.strHeader = "Timesheet"

    End Sub


    ''' <summary>
    ''' Fills the headers of columns 6 to 12 with seven consecutive dates counted from StartDate.
    ''' For the 14-day type it also fills columns 13 to 19. For example, a start on a Monday gives
    ''' column 6 "Mon …" and column 12 the following Sunday.
    ''' </summary>
    Private Sub SetHeader()

        Dim dtStart As Date
        ' intCol walks the grid columns and intValue is the day offset. The two always differ by
        ' 6.
        Dim intCol As Integer = 6
        Dim intValue As Integer = 0

        dtStart = objTimesheet.StartDate

        Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
        intCol = intCol + 1
        intValue = intValue + 1
        Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
        intCol = intCol + 1
        intValue = intValue + 1
        Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
        intCol = intCol + 1
        intValue = intValue + 1
        Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
        intCol = intCol + 1
        intValue = intValue + 1
        Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
        intCol = intCol + 1
        intValue = intValue + 1
        Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
        intCol = intCol + 1
        intValue = intValue + 1
        Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))

        ' Same fixed period type check as in Page_Load. Both places must agree with Days, or
        ' headers and filled cells will not line up.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then

            intCol = intCol + 1
            intValue = intValue + 1
            Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
            intCol = intCol + 1
            intValue = intValue + 1
            Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
            intCol = intCol + 1
            intValue = intValue + 1
            Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
            intCol = intCol + 1
            intValue = intValue + 1
            Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
            intCol = intCol + 1
            intValue = intValue + 1
            Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
            intCol = intCol + 1
            intValue = intValue + 1
            Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))
            intCol = intCol + 1
            intValue = intValue + 1
            Grd.Columns(intCol).HeaderText = HeaderDate(dtStart.AddDays(intValue))

        End If

        ' Binding happens here, after the headers are set, so every later grid step depends on
        ' SetHeader having run.
        DataGrid()

    End Sub

    ''' <summary>
    ''' Builds a short day label from the weekday plus month and day without zero padding. For
    ''' example, a Tuesday with Month 11 and Day 5 gives "Tue 11/5". Every DayOfWeek value has a
    ''' case, so the empty default is never returned.
    ''' </summary>
    Private Function HeaderDate(dtDate As Date) As String

        Dim strDayOfWeek As String = ""

        Select Case dtDate.DayOfWeek
            Case DayOfWeek.Monday
                strDayOfWeek = "Mon " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Tuesday
                strDayOfWeek = "Tue " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Wednesday
                strDayOfWeek = "Wed " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Thursday
                strDayOfWeek = "Thu " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Friday
                strDayOfWeek = "Fri " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Saturday
                strDayOfWeek = "Sat " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Sunday
                strDayOfWeek = "Sun " & dtDate.Month & "/" & dtDate.Day
        End Select

        Return strDayOfWeek

    End Function

    ''' <summary>
    ''' Loads the detail rows, appends one empty row, binds the grid, then hides columns, lays out
    ''' the total row and fills values. The last grid row is therefore always the appended blank
    ''' row, which AddDescription and SetValueDetail treat as the totals row.
    ''' </summary>
    Private Sub DataGrid()

        Dim dtNewDataTable As New DataTable
        Dim strFieldTimesheet() As String = New String() {"tblTimesheet.TimesheetId"}
        Dim drNewRow As DataRow

        Try
            ' Filters by this timesheet id and the session account id. The many empty strings,
            ' zeros and fixed dates leave the other filters unused. strField and strJoin shape the
            ' select list.
            dt = objTimesheetDetails.GetTimesheetDetailDataTable(True, "", strTimesheetId, "", "", "",
                                                                 "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#,
                                                                 "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "",
                                                                 "", "", "", "00000000-0000-0000-0000-000000000000", strField, strJoin, "", "")

            ' The extra row is added after the query so it sorts last. It carries no
            ' TimesheetDetailId, which is why the per-row lookups must skip it.
            drNewRow = dt.NewRow
            dt.Rows.Add(drNewRow)

            Grd.DataSource = dt
            Grd.DataBind()

            ' Columns are hidden only after binding, because Grd.Columns visibility applies to the
            ' bound output.
            HideCertainColumns()

            ' AddDescription must run before SetValue, because SetValueDetail later fills the same
            ' last row's hour and percentage labels that AddDescription leaves visible.
            AddDescription()
            SetValue()

        Catch ex As Exception

            ' Any failure in loading or filling the grid is stored in the session and the user is
            ' sent to the error page, which can read it from there.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

    End Sub

    ''' <summary>
    ''' Works only on the last row. It hides the name and clock In/Out labels for days 1 to 14, then
    ''' rewrites the leading cells as a bottom-aligned "Total" cell that spans the visible
    ''' description columns.
    ''' </summary>
    Private Sub AddDescription()

        For i As Integer = 0 To Grd.Rows.Count - 1
            ' The last index is the blank row added in DataGrid; all other rows are left untouched
            ' here.
            If i = Grd.Rows.Count - 1 Then

                ' Name labels are hidden only for columns still shown. Labels in columns that
                ' HideCertainColumns already hid need no change.
                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    CType(Grd.Rows(i).FindControl("LabClientName"), Label).Visible = False
                End If

                CType(Grd.Rows(i).FindControl("LabPojectName"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabTaskName"), Label).Visible = False


                If objTimesheetSetup.ShowCostCenterinTimeSheet = True Then
                    CType(Grd.Rows(i).FindControl("LabCostCenterName"), Label).Visible = False
                End If


                If objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then
                    CType(Grd.Rows(i).FindControl("LabWorkTypeName"), Label).Visible = False
                End If

                ' All fourteen day pairs are hidden whatever Days is, so the In/Out label ids for
                ' days 1 to 14 must exist in the row template.
                CType(Grd.Rows(i).FindControl("LabDay1In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay1Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay2In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay2Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay3In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay3Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay4In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay4Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay5In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay5Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay6In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay6Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay7In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay7Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay8In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay8Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay9In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay9Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay10In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay10Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay11In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay11Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay12In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay12Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay13In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay13Out"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay14In"), Label).Visible = False
                CType(Grd.Rows(i).FindControl("LabDay14Out"), Label).Visible = False

                ' The branches run in order and the first match wins. For example, with client off
                ' and cost center on, the third branch is taken whatever the work type flag is.
                If objTimesheetSetup.ShowCostCenterinTimeSheet = False And
                    objTimesheetSetup.ShowWorkTypeinTimeSheet = False And
                    objTimesheetSetup.ShowClientinTimesheet = False Then

                    ' With all three optional columns hidden, cell 2 spans 2 columns and cell 3 is
                    ' hidden, so the label sits directly before the day columns at index 6.
                    Grd.Rows(i).Cells(2).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(2).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(2).ColumnSpan = 2
                    Grd.Rows(i).Cells(3).Visible = False

                ElseIf objTimesheetSetup.ShowCostCenterinTimeSheet = False And
                    objTimesheetSetup.ShowWorkTypeinTimeSheet = False And
                    objTimesheetSetup.ShowClientinTimesheet = True Then

                    ' With only the client shown, the label starts at cell 1 and spans 3 cells,
                    ' covering the now hidden cells 2 and 3.
                    Grd.Rows(i).Cells(1).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(1).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(1).ColumnSpan = 3
                    Grd.Rows(i).Cells(3).Visible = False
                    Grd.Rows(i).Cells(2).Visible = False

                ElseIf objTimesheetSetup.ShowClientinTimesheet = False And
                    objTimesheetSetup.ShowCostCenterinTimeSheet = True Then

                    ' Client hidden and cost center shown: cell 2 spans 3 cells, so cells 3 and 4
                    ' are hidden to keep the row width equal to the header.
                    Grd.Rows(i).Cells(2).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(2).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(2).ColumnSpan = 3
                    Grd.Rows(i).Cells(3).Visible = False
                    Grd.Rows(i).Cells(4).Visible = False

                ElseIf objTimesheetSetup.ShowClientinTimesheet = False And
                    objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then

                    ' Reached only with client and cost center off and work type on. Cells 3 to 5
                    ' are hidden beneath the 3-cell span.
                    Grd.Rows(i).Cells(2).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(2).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(2).ColumnSpan = 3
                    Grd.Rows(i).Cells(3).Visible = False
                    Grd.Rows(i).Cells(4).Visible = False
                    Grd.Rows(i).Cells(5).Visible = False

                ElseIf objTimesheetSetup.ShowClientinTimesheet = False Then

                    Grd.Rows(i).Cells(2).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(2).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(2).ColumnSpan = 3
                    Grd.Rows(i).Cells(3).Visible = False
                    Grd.Rows(i).Cells(4).Visible = False


                ElseIf objTimesheetSetup.ShowCostCenterinTimeSheet = False Then

                    ' Client shown with work type but no cost center: the label spans 4 cells
                    ' starting at cell 1.
                    Grd.Rows(i).Cells(1).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(1).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(1).ColumnSpan = 4
                    Grd.Rows(i).Cells(2).Visible = False
                    Grd.Rows(i).Cells(3).Visible = False
                    Grd.Rows(i).Cells(4).Visible = False
                    Grd.Rows(i).Cells(5).Visible = False

                ElseIf objTimesheetSetup.ShowWorkTypeinTimeSheet = False Then

                    Grd.Rows(i).Cells(1).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(1).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(1).ColumnSpan = 4
                    Grd.Rows(i).Cells(2).Visible = False
                    Grd.Rows(i).Cells(3).Visible = False
                    Grd.Rows(i).Cells(4).Visible = False
                    Grd.Rows(i).Cells(5).Visible = False

                Else

                    ' All optional columns are shown, so the label spans cells 1 to 5 and the four
                    ' cells it covers are hidden.
                    Grd.Rows(i).Cells(1).Text() = "<br/><br/><b> Total </b>"
                    Grd.Rows(i).Cells(1).VerticalAlign = WebControls.VerticalAlign.Bottom
                    Grd.Rows(i).Cells(1).ColumnSpan = 5
                    Grd.Rows(i).Cells(2).Visible = False
                    Grd.Rows(i).Cells(3).Visible = False
                    Grd.Rows(i).Cells(4).Visible = False
                    Grd.Rows(i).Cells(5).Visible = False

                End If

            End If
        Next

    End Sub


    ''' <summary>
    ''' Fills the header labels, then the grid cells via SetValueDetail. The percentage labels are
    ''' hidden last, so SetValueDetail's writes to them do not show.
    ''' </summary>
    Private Sub SetValue()


        ' Label.Text renders as raw HTML. The name is encoded because it is joined to bold markup,
        ' while the fixed text is not.
        labEmployeeName.Text = "<b> Employee : </b>" & HttpUtility.HtmlEncode(objTimesheet.Employee.FullName)

        ' Dates use the short date format of the current culture.
        labPeriod.Text = "<b> Period : </b>" & objTimesheet.StartDate.ToShortDateString & " - " & objTimesheet.EndDate.ToShortDateString
        ' GetTimeFormat splits the decimal duration into whole hours and the digits after the
        ' point. For example, 12.25 becomes "12:25".
        LabTotalDuration.Text = GetTimeFormat(objTimesheet.TotalDuration)
        LabTotalHours.Text = objTimesheet.TotalHours

        SetValueDetail()


        ' This flag alone decides whether percentages show at all. ShowCompletedProjectinTimesheet
        ' only controls whether per-row values are written.
        If objTimesheetSetup.ShowTaskPercentageInTimesheet = False Then
            HidePercentage()
        End If


    End Sub


    ''' <summary>
    ''' Hides the LabDayNPer label for days 1 to Days in every row, including the totals row.
    ''' </summary>
    Private Sub HidePercentage()

        For j As Integer = 0 To Grd.Rows.Count - 1
            For i As Integer = 1 To Days

                CType(Grd.Rows(j).FindControl("LabDay" & i & "Per"), Label).Visible = False

            Next
        Next

    End Sub

    ''' <summary>
    ''' Rows are handled in ascending order. Each detail row fills its labels and adds one TimeData
    ''' per matched day to alTotal. The last row, reached only after all of them, sums alTotal per
    ''' day, writes the totals, and hides day columns whose total is zero.
    ''' </summary>
    Private Sub SetValueDetail()

        ' Collects one TimeData per day entry across all detail rows, each tagged with its day
        ' Index from 1 to Days.
        Dim alTotal As New ArrayList

        For i As Integer = 0 To Grd.Rows.Count - 1

            ' The blank totals row appended in DataGrid; it has no detail id, so only totals are
            ' computed for it.
            If i = Grd.Rows.Count - 1 Then

                ' One accumulator per possible day. Entries are routed by Index, so days beyond
                ' Days stay at zero.
                Dim MyTotal1 As New TimeData
                Dim MyTotal2 As New TimeData
                Dim MyTotal3 As New TimeData
                Dim MyTotal4 As New TimeData
                Dim MyTotal5 As New TimeData
                Dim MyTotal6 As New TimeData
                Dim MyTotal7 As New TimeData
                Dim MyTotal8 As New TimeData
                Dim MyTotal9 As New TimeData
                Dim MyTotal10 As New TimeData
                Dim MyTotal11 As New TimeData
                Dim MyTotal12 As New TimeData
                Dim MyTotal13 As New TimeData
                Dim MyTotal14 As New TimeData

                ' Hours, minutes and percentages are summed separately. Minutes may exceed 59 here
                ' and are carried into hours only when formatted below.
                For Each MyTotal As TimeData In alTotal

                    Select Case MyTotal.Index

                        Case 1
                            MyTotal1.Hour = (MyTotal1.Hour + MyTotal.Hour)
                            MyTotal1.Min = (MyTotal1.Min + MyTotal.Min)
                            MyTotal1.Per = (MyTotal1.Per + MyTotal.Per)
                        Case 2
                            MyTotal2.Hour = (MyTotal2.Hour + MyTotal.Hour)
                            MyTotal2.Min = (MyTotal2.Min + MyTotal.Min)
                            MyTotal2.Per = (MyTotal2.Per + MyTotal.Per)
                        Case 3
                            MyTotal3.Hour = (MyTotal3.Hour + MyTotal.Hour)
                            MyTotal3.Min = (MyTotal3.Min + MyTotal.Min)
                            MyTotal3.Per = (MyTotal3.Per + MyTotal.Per)
                        Case 4
                            MyTotal4.Hour = (MyTotal4.Hour + MyTotal.Hour)
                            MyTotal4.Min = (MyTotal4.Min + MyTotal.Min)
                            MyTotal4.Per = (MyTotal4.Per + MyTotal.Per)
                        Case 5
                            MyTotal5.Hour = (MyTotal5.Hour + MyTotal.Hour)
                            MyTotal5.Min = (MyTotal5.Min + MyTotal.Min)
                            MyTotal5.Per = (MyTotal5.Per + MyTotal.Per)
                        Case 6
                            MyTotal6.Hour = (MyTotal6.Hour + MyTotal.Hour)
                            MyTotal6.Min = (MyTotal6.Min + MyTotal.Min)
                            MyTotal6.Per = (MyTotal6.Per + MyTotal.Per)
                        Case 7
                            MyTotal7.Hour = (MyTotal7.Hour + MyTotal.Hour)
                            MyTotal7.Min = (MyTotal7.Min + MyTotal.Min)
                            MyTotal7.Per = (MyTotal7.Per + MyTotal.Per)
                        Case 8
                            MyTotal8.Hour = (MyTotal8.Hour + MyTotal.Hour)
                            MyTotal8.Min = (MyTotal8.Min + MyTotal.Min)
                            MyTotal8.Per = (MyTotal8.Per + MyTotal.Per)
                        Case 9
                            MyTotal9.Hour = (MyTotal9.Hour + MyTotal.Hour)
                            MyTotal9.Min = (MyTotal9.Min + MyTotal.Min)
                            MyTotal9.Per = (MyTotal9.Per + MyTotal.Per)
                        Case 10
                            MyTotal10.Hour = (MyTotal10.Hour + MyTotal.Hour)
                            MyTotal10.Min = (MyTotal10.Min + MyTotal.Min)
                            MyTotal10.Per = (MyTotal10.Per + MyTotal.Per)
                        Case 11
                            MyTotal11.Hour = (MyTotal11.Hour + MyTotal.Hour)
                            MyTotal11.Min = (MyTotal11.Min + MyTotal.Min)
                            MyTotal11.Per = (MyTotal11.Per + MyTotal.Per)
                        Case 12
                            MyTotal12.Hour = (MyTotal12.Hour + MyTotal.Hour)
                            MyTotal12.Min = (MyTotal12.Min + MyTotal.Min)
                            MyTotal12.Per = (MyTotal12.Per + MyTotal.Per)
                        Case 13
                            MyTotal13.Hour = (MyTotal13.Hour + MyTotal.Hour)
                            MyTotal13.Min = (MyTotal13.Min + MyTotal.Min)
                            MyTotal13.Per = (MyTotal13.Per + MyTotal.Per)
                        Case 14
                            MyTotal14.Hour = (MyTotal14.Hour + MyTotal.Hour)
                            MyTotal14.Min = (MyTotal14.Min + MyTotal.Min)
                            MyTotal14.Per = (MyTotal14.Per + MyTotal.Per)

                    End Select

                Next

                ' Only days 1 to Days get total labels. For each day, whole hours are the summed
                ' hours plus minutes divided by 60 and truncated, and the minutes are the
                ' remainder. For example, Hour 7 with Min 90 gives 7 + 1 = 8, shown as "08:30".
                For i2 As Integer = 1 To Days

                    Select Case i2

                        Case 1

                            ' Values of 9 or less get a leading zero, and minutes are formatted to
                            ' two digits.
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal1.Hour + Math.Truncate(MyTotal1.Min / 60) > 9, MyTotal1.Hour + Math.Truncate(MyTotal1.Min / 60), "0" & MyTotal1.Hour + Math.Truncate(MyTotal1.Min / 60)) & ":" &
                                    Format(MyTotal1.Min Mod 60, "00") _
                                & "</b>"

                            ' The percentage total is the plain sum of the day's per-row
                            ' percentages, written even if the labels are later hidden by
                            ' HidePercentage.
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal1.Per & "%" _
                                        & "</b>"
                        Case 2
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal2.Hour + Math.Truncate(MyTotal2.Min / 60) > 9, MyTotal2.Hour + Math.Truncate(MyTotal2.Min / 60), "0" & MyTotal2.Hour + Math.Truncate(MyTotal2.Min / 60)) & ":" &
                                    Format(MyTotal2.Min Mod 60, "00") _
                                & "</b>"
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal2.Per & "%" _
                                        & "</b>"
                        Case 3
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal3.Hour + Math.Truncate(MyTotal3.Min / 60) > 9, MyTotal3.Hour + Math.Truncate(MyTotal3.Min / 60), "0" & MyTotal3.Hour + Math.Truncate(MyTotal3.Min / 60)) & ":" &
                                    Format(MyTotal3.Min Mod 60, "00") _
                                & "</b>"
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal3.Per & "%" _
                                        & "</b>"
                        Case 4
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal4.Hour + Math.Truncate(MyTotal4.Min / 60) > 9, MyTotal4.Hour + Math.Truncate(MyTotal4.Min / 60), "0" & MyTotal4.Hour + Math.Truncate(MyTotal4.Min / 60)) & ":" &
                                    Format(MyTotal4.Min Mod 60, "00") _
                                & "</b>"
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal4.Per & "%" _
                                        & "</b>"

                        Case 5
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal5.Hour + Math.Truncate(MyTotal5.Min / 60) > 9, MyTotal5.Hour + Math.Truncate(MyTotal5.Min / 60), "0" & MyTotal5.Hour + Math.Truncate(MyTotal5.Min / 60)) & ":" &
                                    Format(MyTotal5.Min Mod 60, "00") _
                                & "</b>"
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal5.Per & "%" _
                                        & "</b>"
                        Case 6
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal6.Hour + Math.Truncate(MyTotal6.Min / 60) > 9, MyTotal6.Hour + Math.Truncate(MyTotal6.Min / 60), "0" & MyTotal6.Hour + Math.Truncate(MyTotal6.Min / 60)) & ":" &
                                    Format(MyTotal6.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal6.Per & "%" _
                                        & "</b>"
                        Case 7
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal7.Hour + Math.Truncate(MyTotal7.Min / 60) > 9, MyTotal7.Hour + Math.Truncate(MyTotal7.Min / 60), "0" & MyTotal7.Hour + Math.Truncate(MyTotal7.Min / 60)) & ":" &
                                    Format(MyTotal7.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal7.Per & "%" _
                                        & "</b>"

                        Case 8
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal8.Hour + Math.Truncate(MyTotal8.Min / 60) > 9, MyTotal8.Hour + Math.Truncate(MyTotal8.Min / 60), "0" & MyTotal8.Hour + Math.Truncate(MyTotal8.Min / 60)) & ":" &
                                    Format(MyTotal8.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal8.Per & "%" _
                                        & "</b>"
                        Case 9
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal9.Hour + Math.Truncate(MyTotal9.Min / 60) > 9, MyTotal9.Hour + Math.Truncate(MyTotal9.Min / 60), "0" & MyTotal9.Hour + Math.Truncate(MyTotal9.Min / 60)) & ":" &
                                    Format(MyTotal9.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal9.Per & "%" _
                                        & "</b>"
                        Case 10
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal10.Hour + Math.Truncate(MyTotal10.Min / 60) > 9, MyTotal10.Hour + Math.Truncate(MyTotal10.Min / 60), "0" & MyTotal10.Hour + Math.Truncate(MyTotal10.Min / 60)) & ":" &
                                    Format(MyTotal10.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal10.Per & "%" _
                                        & "</b>"
                        Case 11
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal11.Hour + Math.Truncate(MyTotal11.Min / 60) > 9, MyTotal11.Hour + Math.Truncate(MyTotal11.Min / 60), "0" & MyTotal11.Hour + Math.Truncate(MyTotal11.Min / 60)) & ":" &
                                    Format(MyTotal11.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal11.Per & "%" _
                                        & "</b>"
                        Case 12
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal12.Hour + Math.Truncate(MyTotal12.Min / 60) > 9, MyTotal12.Hour + Math.Truncate(MyTotal12.Min / 60), "0" & MyTotal12.Hour + Math.Truncate(MyTotal12.Min / 60)) & ":" &
                                    Format(MyTotal12.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal12.Per & "%" _
                                        & "</b>"
                        Case 13
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal13.Hour + Math.Truncate(MyTotal13.Min / 60) > 9, MyTotal13.Hour + Math.Truncate(MyTotal13.Min / 60), "0" & MyTotal13.Hour + Math.Truncate(MyTotal13.Min / 60)) & ":" &
                                    Format(MyTotal13.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal13.Per & "%" _
                                        & "</b>"
                        Case 14
                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Hours"), Label).Text = "<b>" &
                                    IIf(MyTotal14.Hour + Math.Truncate(MyTotal14.Min / 60) > 9, MyTotal14.Hour + Math.Truncate(MyTotal14.Min / 60), "0" & MyTotal14.Hour + Math.Truncate(MyTotal14.Min / 60)) & ":" &
                                    Format(MyTotal14.Min Mod 60, "00") _
                                & "</b>"

                            CType(Grd.Rows(i).FindControl("LabDay" & i2 & "Per"), Label).Text = "<b>" &
                                            MyTotal14.Per & "%" _
                                        & "</b>"

                    End Select

                Next

                ' Columns 6 to 19 map to days 1 to 14, and a column is hidden when its day has no
                ' time. With Days at 7, totals 8 to 14 stay zero, so columns 13 to 19 are always
                ' hidden.
                If MyTotal1.Hour = 0 And MyTotal1.Min = 0 Then
                    Grd.Columns(6).Visible = False
                End If
                If MyTotal2.Hour = 0 And MyTotal2.Min = 0 Then
                    Grd.Columns(7).Visible = False
                End If
                If MyTotal3.Hour = 0 And MyTotal3.Min = 0 Then
                    Grd.Columns(8).Visible = False
                End If
                If MyTotal4.Hour = 0 And MyTotal4.Min = 0 Then
                    Grd.Columns(9).Visible = False
                End If
                If MyTotal5.Hour = 0 And MyTotal5.Min = 0 Then
                    Grd.Columns(10).Visible = False
                End If
                If MyTotal6.Hour = 0 And MyTotal6.Min = 0 Then
                    Grd.Columns(11).Visible = False
                End If
                If MyTotal7.Hour = 0 And MyTotal7.Min = 0 Then
                    Grd.Columns(12).Visible = False
                End If
                If MyTotal8.Hour = 0 And MyTotal8.Min = 0 Then
                    Grd.Columns(13).Visible = False
                End If
                If MyTotal9.Hour = 0 And MyTotal9.Min = 0 Then
                    Grd.Columns(14).Visible = False
                End If
                If MyTotal10.Hour = 0 And MyTotal10.Min = 0 Then
                    Grd.Columns(15).Visible = False
                End If
                If MyTotal11.Hour = 0 And MyTotal11.Min = 0 Then
                    Grd.Columns(16).Visible = False
                End If
                If MyTotal12.Hour = 0 And MyTotal12.Min = 0 Then
                    Grd.Columns(17).Visible = False
                End If
                If MyTotal13.Hour = 0 And MyTotal13.Min = 0 Then
                    Grd.Columns(18).Visible = False
                End If
                If MyTotal14.Hour = 0 And MyTotal14.Min = 0 Then
                    Grd.Columns(19).Visible = False
                End If

            Else

                ' A normal detail row: the full detail object is loaded by the id held in the
                ' row's LabTimesheetDetailId label, so that label must be bound to the detail id.
                Dim MyTimeSheeetDetail As New TTS.TimesheetDetail
                Dim MyTimesheetDetailTimes As New ArrayList

                MyTimeSheeetDetail = objTimesheetDetails.GetById(CType(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text)


                ' Names are written only for shown columns and are HTML-encoded because they come
                ' from stored data.
                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    CType(Grd.Rows(i).FindControl("LabClientName"), Label).Text = HttpUtility.HtmlEncode(MyTimeSheeetDetail.Client.ClientName)
                End If

                CType(Grd.Rows(i).FindControl("LabPojectName"), Label).Text = HttpUtility.HtmlEncode(MyTimeSheeetDetail.Project.ProjectName)
                CType(Grd.Rows(i).FindControl("LabTaskName"), Label).Text = HttpUtility.HtmlEncode(MyTimeSheeetDetail.Task.TaskName)

                If objTimesheetSetup.ShowCostCenterinTimeSheet = True Then
                    CType(Grd.Rows(i).FindControl("LabCostCenterName"), Label).Text = HttpUtility.HtmlEncode(MyTimeSheeetDetail.CostCenter.Name)
                End If

                If objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then
                    CType(Grd.Rows(i).FindControl("LabWorkTypeName"), Label).Text = HttpUtility.HtmlEncode(MyTimeSheeetDetail.WorkType.Name)
                End If


                ' Fetches the times of this one detail row for the session account, with
                ' TimesheetDate passed as an argument alongside the filters.
                MyTimesheetDetailTimes = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "",
                                                                        MyTimeSheeetDetail.TimesheetDetailId.ToString,
                                                                        0, "", "", #1/1/1900#, "",
                                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                                        Session("ses_objEmployee").AccountId.ToString,
                                                                        "", "", "", "",
                                                                        "TimesheetDate", "", True, "", 0, 0)

                '--------------------------------------
                'Fill time data.
                '--------------------------------------
                For Each dt As TimesheetDetailTime In MyTimesheetDetailTimes

                    ' Finds the day column whose date, StartDate plus x - 1, equals the entry's
                    ' TimesheetDate. The comparison is on the full DateTime value, and an entry
                    ' outside days 1 to Days is neither shown nor totaled.
                    For x As Integer = 1 To Days
                        ' The start date comes from the detail's own Timesheet rather than
                        ' objTimesheet.
                        If MyTimeSheeetDetail.Timesheet.StartDate.AddDays(x - 1) = dt.TimesheetDate Then

                            '<----------------- Clock ----> Start and End
                            If objTimesheetSetup.ShowClockStartEnd = True Then
                                ' Clock In/Out times are shown in 24-hour form only when the setup
                                ' asks for them.
                                CType(Grd.Rows(i).FindControl("LabDay" & x & "In"), Label).Text = dt.TimeIn.ToString("HH:mm")
                                CType(Grd.Rows(i).FindControl("LabDay" & x & "Out"), Label).Text = dt.TimeOut.ToString("HH:mm")
                            End If

                            '<------------- Hour:mins ------> Duration
                            Dim str As String = dt.Duration
                            ' Appending ".00" guarantees a second element after the split. For
                            ' example, a duration of 8 gives "8.00" split into {"8","00"}, and
                            ' 7.45 gives {"7","45","00"}, so the digits after the point are read
                            ' as minutes.
                            Dim strArr() As String = (str & ".00").Split(".")

                            Dim MyTotal As New TimeData
                            ' The string parts are converted implicitly to the TimeData numeric
                            ' fields, and the Index ties the entry to its day column for the
                            ' totals row.
                            MyTotal.Hour = strArr(0)
                            MyTotal.Min = strArr(1)
                            MyTotal.Index = x
                            MyTotal.Per = dt.PersentageCompleted
                            alTotal.Add(MyTotal)

                            ' The per-row percentage is written only with this flag, though it is
                            ' always added to the day total.
                            If objTimesheetSetup.ShowCompletedProjectinTimesheet = True Then
                                CType(Grd.Rows(i).FindControl("LabDay" & x & "Per"), Label).Text = dt.PersentageCompleted & "%"
                            End If


                            ' The hour text is compared to 9 by implicit numeric conversion. For
                            ' example, "8" becomes "08", and the minute part is shown exactly as
                            ' split.
                            CType(Grd.Rows(i).FindControl("LabDay" & x & "Hours"), Label).Text =
                                    IIf(strArr(0) > 9, strArr(0), "0" & strArr(0)) & ":" &
                                    strArr(1)

                            ' Stops at the first matching day, so each time entry lands in at most
                            ' one column.
                            Exit For

                        End If

                    Next

                Next

            End If

        Next

    End Sub


    ''' <summary>
    ''' Binds every detail time of this timesheet for the session account to grdComments, with the
    ''' filter by timesheet id rather than by detail id.
    ''' </summary>
    Private Sub FillGridComments()

        Dim MyTSDetailTime As New ArrayList
        MyTSDetailTime = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", "",
                                                                        0, "", "", #1/1/1900#, "",
                                                                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                                                                        Session("ses_objEmployee").AccountId.ToString,
                                                                        "", "", "", "",
                                                                        "", strTimesheetId, False, "", 0, 0)

        ' What each column shows is decided by grdComments' own column definitions.
        grdComments.DataSource = MyTSDetailTime
        grdComments.DataBind()


        Dim tsdt As New TimesheetDetailTime


    End Sub

#End Region


#Region "Subs/Control's buttons"


    ''' <summary>
    ''' strTimesheetId was already set by Page_Load on this postback, so the redirect returns to the
    ''' same timesheet.
    ''' </summary>
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click

        Response.Redirect("Timesheet.aspx?TimesheetId=" & strTimesheetId)

    End Sub


#End Region

    ''' <summary>
    ''' Turns a decimal duration into "HH:mm"-style text by splitting its string form at the point.
    ''' </summary>
    Function GetTimeFormat(ByVal dcDuration As Decimal) As String

        Dim str As String = dcDuration
        ' The ".00" suffix gives whole numbers a minute part. For example, 8 becomes "8.00" split
        ' into {"8","00"}.
        Dim strArr() As String = (str & ".00").Split(".")

        ' For example, 12.25 gives {"12","25","00"}; 12 is above 9, so the result is "12:25",
        ' while 8 gives "08:00".
        Return IIf(strArr(0) > 9, strArr(0), "0" & strArr(0)) & ":" & strArr(1)

    End Function


End Class
