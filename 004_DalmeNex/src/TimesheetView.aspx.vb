Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports TTS
Imports MigraDocCore.Rendering
Imports MigraDocCore.DocumentObjectModel.Tables
Imports LumenWorks.Framework.IO.Csv
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

''' <summary>
''' Code-behind for a read-only timesheet page. Page_Load checks the session and the account, then
''' SetHeader labels the day columns and calls DataGrid. DataGrid binds the detail rows plus one
''' extra blank row, which AddDescription and SetValueDetail turn into a per-day Total row.
''' FillGridComments then binds the time entries to a second grid.
''' </summary>
Public Class TimesheetView
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New TTS.GeneralPreferences
    Dim GeneralPreferencess As New TTS.GeneralPreferencess
    Dim objTimesheet As New TTS.Timesheet
    ''' <summary>
    ''' Shared loader used in Page_Load for the optional detail check and in SetValueDetail to
    ''' reload each grid row's detail.
    ''' </summary>
    Dim objTimesheets As New TTS.Timesheets
    Dim objTimesheetDetail As New TTS.TimesheetDetail
    Dim objTimesheetDetails As New TTS.TimesheetDetails
    ''' <summary>
    ''' Replaced in Page_Load by the setup for the user's account. Its Show... and UseGeoMap flags
    ''' decide which labels, percentages and map links are filled or hidden.
    ''' </summary>
    Dim objTimesheetSetup As New TTS.TimesheetSetup
    Dim objTimesheetSetups As New TTS.TimesheetSetups
    Dim objTimesheetDetailTimes As New TTS.TimesheetDetailTimes
    ''' <summary>
    ''' Set in Page_Load from the timesheet's employee or from the logged-in employee. Its
    ''' TimesheetPeriodTypeId decides both days and which headers SetHeader writes.
    ''' </summary>
    Dim objWorkingDayType As New TTS.WorkingDayType
    ''' <summary>
    ''' Read from the TimesheetId query string. Every later lookup and the breadcrumb link depend on
    ''' it.
    ''' </summary>
    Dim strTimesheetId As String = ""
    ''' <summary>
    ''' Optional. When present, it narrows the detail grid, the comments grid and the summary labels
    ''' to one detail, which must belong to the user's account.
    ''' </summary>
    Dim strTimesheetDetailId As String = ""
    ''' <summary>
    ''' Number of day columns filled and totalled; Page_Load raises it to 14 for one period type.
    ''' SetValueDetail loops 1 To days and its Select Case covers only 1 to 14, so the value must
    ''' stay within 14.
    ''' </summary>
    Dim days As Integer = 7
    Dim bSetStatusEnabeDisable As Boolean = True
    ''' <summary>
    ''' Holds the bound detail rows. DataGrid replaces it and appends one blank row that becomes the
    ''' Total row.
    ''' </summary>
    Dim dt As DataTable = New DataTable
    ''' <summary>
    ''' Holds either the client employee or the employee from session. It is used late-bound for
    ''' AccountId and, in the employee branch, for WorkingDayType.
    ''' </summary>
    Dim objUser As Object
    ''' <summary>
    ''' Columns selected by GetTimesheetDetailDataTable in DataGrid; the status name arrives through
    ''' strJoin under the alias StatusName.
    ''' </summary>
    Dim strField() As String = {"tblTimesheetDetail.TimesheetDetailId",
                                        "tblTimesheetDetail.TimesheetId",
                                        "tblTimesheetDetail.ClientId",
                                        "tblTimesheetDetail.ProjectId",
                                        "tblTimesheetDetail.TaskId",
                                        "tblTimesheetDetail.CostCenterId",
                                        "tblTimesheetDetail.WorkTypeId",
                                        "tblTimesheetDetail.AbsenceTypeId", "tblStatus.Name as StatusName"}
    ''' <summary>
    ''' A left outer join, so a detail whose StatusId has no match in tblStatus is still returned,
    ''' just with a null StatusName.
    ''' </summary>
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblTimesheetDetail.StatusId = tblStatus.StatusId"}

    ''' <summary>
    ''' Runs the whole page on every load in a fixed order: session and query checks, tags,
    ''' timesheet and access checks, setup and period length, navigation, then the grids.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A request without a session object type is sent to the login page before any query
        ' string is read.
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If
        strTimesheetId = Request.QueryString("TimesheetId")
        strTimesheetDetailId = Request.QueryString("TimesheetDetailId")

        ' A missing TimesheetId ends the response here, so the steps below can rely on
        ' strTimesheetId being set.
        If strTimesheetId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Only sets privileges and section headings on the page's tag controls, so it does not
        ' depend on the timesheet loaded next.
        LoadTag()

        ' The timesheet must be loaded before the role branch, because the client-employee branch
        ' reads its Employee.
        objTimesheet = objTimesheets.GetById(strTimesheetId)
        ' A client employee opens this page from TimesheetApproval.aspx; the working days are then
        ' those of the timesheet's employee.
        If Session("ses_object_type") = SessionObjects.My.Enum_ObjectType.ClientEmployee Then
            objUser = Session("ses_objClientEmployee")
            objWorkingDayType = objTimesheet.Employee.WorkingDayType
        Else
            objUser = Session("ses_objEmployee")
            objWorkingDayType = objUser.WorkingDayType
        End If
        ' Access rule: the timesheet's AccountId must equal the user's. When a detail id was
        ' given, that detail's AccountId must match as well, and either mismatch ends the
        ' response. The user's AccountId goes through its string form into a Guid because objUser
        ' is typed Object.
        If objTimesheet.AccountId <> New Guid(objUser.AccountId.ToString) OrElse (strTimesheetDetailId <> Nothing AndAlso objTimesheetDetails.GetById(strTimesheetDetailId).AccountId <> New Guid(objUser.AccountId.ToString)) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' Setup is looked up by the user's account id, not by the timesheet, so all display flags
        ' follow the viewer's account.
        objTimesheetSetup = objTimesheetSetups.GetById(objUser.AccountId.ToString)

        ' For this period type the grid shows 14 day columns instead of the default 7. SetHeader
        ' tests the same id to add headers for days 8 to 14.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
            days = 14
        End If

        ' Asks the browser to run setupResponsiveTables after the page script loads, on every
        ' request.
        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        ' Breadcrumb back to the approval list, then to this page with the current TimesheetId so
        ' the link reopens the same timesheet.
        Dim tagNavigation As NavigationTag = Page.FindControl("tagNavigation")
        With tagNavigation
            .AddLink("Timesheet Approval", "TimesheetApproval.aspx")
            .AddLink("Timesheet View", "TimesheetView.aspx?TimesheetId=" & strTimesheetId)
        End With

        ' Marks the current menu entry for the menu tag.
        Dim tagMenu As MenuTag = Page.FindControl("tagMenu")
        With tagMenu
            .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            .strMenuItem = "My Timesheet"
        End With

        ' Must come after days and objWorkingDayType are set above. SetHeader calls DataGrid,
        ' which binds and fills the main grid.
        SetHeader()

        ' Binds the comments grid after the main grid, using the same timesheet, detail and
        ' account filters.
        FillGridComments()
    End Sub

    ''' <summary>
    ''' Finds each tag control by its ID and sets privileges and headings. FindControl returns
    ''' Nothing for a missing ID, so renaming a control in the markup makes the member access inside
    ''' the With block throw.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagStartTags As StartTags = Page.FindControl("tagStartTags")
        With tagStartTags
            .SetFilePrivileges()
        End With

        Dim tagHeader As HeaderTag = Page.FindControl("tagHeader")
        With tagHeader
            .strHeader = "Timesheet View"

        End With

        Dim tagFormA As FormTagA = Page.FindControl("tagFormA")
        With tagFormA
            .strHeader = "Timesheet"
        End With


        Dim tagFormC As FormTagC = Page.FindControl("tagFormC")
        With tagFormC
            .strHeader = "Comments"
        End With
    End Sub

    ''' <summary>
    ''' Writes the day headers into grid columns 6 onward. i is the day offset from StartDate and j
    ''' is the column index, so day n (counting from 1) lands in column n + 5. For a start date that
    ''' is a Monday, column 6 is headed "Mon" and column 12 "Sun", each followed by its month/day.
    ''' </summary>
    Private Sub SetHeader()
        Dim dtDate As DateTime
        Dim i As Integer
        Dim j As Integer = 6
        i = 0
        dtDate = objTimesheet.StartDate
        ' The first seven headers are written for either of two period types. Any other type
        ' leaves columns 6 to 12 with the header text from the markup.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "08098381-335f-4a03-b224-e7a19e1d6aa0" Or objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
        End If

        ' Only the 14-day type continues into columns 13 to 19, with j and i carrying on from 12
        ' and 6.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
            j += 1
            i += 1
            Grd.Columns(j).HeaderText = HeaderDate(dtDate.AddDays(i))
        End If
        ' Binding happens here, after the headers are set, so header text is in place before the
        ' rows are created.
        DataGrid()
    End Sub

    ''' <summary>
    ''' Builds a weekday abbreviation plus month/day with no zero padding; a Friday on day 9 of
    ''' month 5 gives "Fri 5/9". Every DayOfWeek value has a case, so the empty starting value is
    ''' never returned.
    ''' </summary>
    Private Function HeaderDate(ByVal dtDate As DateTime) As String
        Dim strDate As String = ""
        Select Case dtDate.DayOfWeek
            Case DayOfWeek.Monday
                strDate = "Mon" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Tuesday
                strDate = "Tue" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Wednesday
                strDate = "Wed" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Thursday
                strDate = "Thu" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Friday
                strDate = "Fri" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Saturday
                strDate = "Sat" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Sunday
                strDate = "Sun" & " " & dtDate.Month & "/" & dtDate.Day
        End Select
        Return strDate
    End Function

    Private Sub DataGrid()
        Dim dtData As New DataTable
        Dim strOrderBy() As String = {"tblTimesheet.TimesheetId"}

        Try

            ' Filters by the optional detail id, the timesheet id and the user's account id,
            ' selecting strField through strJoin.
            dt = objTimesheetDetails.GetTimesheetDetailDataTable(True, strTimesheetDetailId, strTimesheetId, "", "", "", "", "", Nothing, Nothing, Nothing, Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objUser.AccountId.ToString, "", "", "", "", "", "", "", "", "00000000-0000-0000-0000-000000000000", strField, strJoin, "", "")

            ' The appended blank row becomes the last grid row, which AddDescription and
            ' SetValueDetail treat as the Total row. With no details, the grid holds only this
            ' row.
            Dim row As DataRow = dt.NewRow()

            dt.Rows.Add(row)

            Grd.DataSource = dt
            Grd.DataBind()
            ' The order matters: AddDescription hides the Total row's labels first, then SetValue
            ' fills the summary and SetValueDetail fills the rows and totals.
            AddDescription()
            SetValue()
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Changes only the last row, the blank Total row; detail rows above it are left as bound.
    ''' </summary>
    Private Sub AddDescription()

        For i As Integer = 0 To Grd.Rows.Count - 1
            If i = Grd.Rows.Count - 1 Then
                ' Client, cost center and work type labels are hidden only when the setup shows
                ' them. Project and task labels are hidden on this row in every case.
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
                ' With clock start/end enabled, the In and Out labels for all 14 days are hidden
                ' on the Total row, whatever the value of days.
                If objTimesheetSetup.ShowClockStartEnd = True Then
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
                End If
                ' Cell 1 spans five columns and cells 2 to 5 are hidden. The "Total" text
                ' therefore covers the description columns while the day cells stay under their
                ' headers from column 6 onward.
                Grd.Rows(i).Cells(1).Text = "<br/><br/><b> Total </b>"
                Grd.Rows(i).Cells(1).VerticalAlign = VerticalAlign.Bottom
                Grd.Rows(i).Cells(1).ColumnSpan = 5
                Grd.Rows(i).Cells(2).Visible = False
                Grd.Rows(i).Cells(3).Visible = False
                Grd.Rows(i).Cells(4).Visible = False
                Grd.Rows(i).Cells(5).Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the header labels from the timesheet and from the single detail named in the query
    ''' string, then hands over to SetValueDetail for the grid cells.
    ''' </summary>
    Private Sub SetValue()
        Dim objTimesheetDetail As New TTS.TimesheetDetail
        Dim objTimesheetDetails As New TTS.TimesheetDetails
        objTimesheetDetail = objTimesheetDetails.GetById(strTimesheetDetailId)
        labEmployeeName.Text = objTimesheet.Employee.FullName
        labPeriod.Text = objTimesheet.StartDate.ToShortDateString & " - " & objTimesheet.EndDate.ToShortDateString
        ' The duration's string form has its dot replaced by a colon, so "8.30" is shown as
        ' "8:30".
        LabTotalDuration.Text = objTimesheetDetail.TotalDuration.ToString.Replace(".", ":")
        ' Shows BillableHours plus NonBillableHours of that same detail.
        LabTotalHours.Text = objTimesheetDetail.BillableHours + objTimesheetDetail.NonBillableHours
        SetValueDetail()
    End Sub

    ''' <summary>
    ''' Walks the grid rows top to bottom. Each detail row fills its day cells and adds one TimeData
    ''' per matched entry to arr. Because the Total row is last, arr is complete when that row sums
    ''' it.
    ''' </summary>
    Private Sub SetValueDetail()
        ' Collects one TimeData per shown time entry across all detail rows. Index is the day
        ' number 1 to 14; Hour, Min and Per are that entry's values.
        Dim arr As New ArrayList

        For i As Integer = 0 To Grd.Rows.Count - 1
            If i = Grd.Rows.Count - 1 Then

                Dim objTotalDay1 As New TimeData
                Dim objTotalDay2 As New TimeData
                Dim objTotalDay3 As New TimeData
                Dim objTotalDay4 As New TimeData
                Dim objTotalDay5 As New TimeData
                Dim objTotalDay6 As New TimeData
                Dim objTotalDay7 As New TimeData
                Dim objTotalDay8 As New TimeData
                Dim objTotalDay9 As New TimeData
                Dim objTotalDay10 As New TimeData
                Dim objTotalDay11 As New TimeData
                Dim objTotalDay12 As New TimeData
                Dim objTotalDay13 As New TimeData
                Dim objTotalDay14 As New TimeData

                ' Adds each entry to the day total chosen by its Index; an Index outside 1 to 14
                ' is skipped. Hours and minutes are summed separately and only normalised when
                ' printed below.
                For Each objTotalResult As TimeData In arr
                    Select Case objTotalResult.Index
                        Case 1
                            objTotalDay1.Hour += objTotalResult.Hour
                            objTotalDay1.Min += objTotalResult.Min
                            objTotalDay1.Per += objTotalResult.Per

                        Case 2
                            objTotalDay2.Hour += objTotalResult.Hour
                            objTotalDay2.Min += objTotalResult.Min
                            objTotalDay2.Per += objTotalResult.Per
                        Case 3
                            objTotalDay3.Hour += objTotalResult.Hour
                            objTotalDay3.Min += objTotalResult.Min
                            objTotalDay3.Per += objTotalResult.Per
                        Case 4
                            objTotalDay4.Hour += objTotalResult.Hour
                            objTotalDay4.Min += objTotalResult.Min
                            objTotalDay4.Per += objTotalResult.Per
                        Case 5
                            objTotalDay5.Hour += objTotalResult.Hour
                            objTotalDay5.Min += objTotalResult.Min
                            objTotalDay5.Per += objTotalResult.Per
                        Case 6
                            objTotalDay6.Hour += objTotalResult.Hour
                            objTotalDay6.Min += objTotalResult.Min
                            objTotalDay6.Per += objTotalResult.Per
                        Case 7
                            objTotalDay7.Hour += objTotalResult.Hour
                            objTotalDay7.Min += objTotalResult.Min
                            objTotalDay7.Per += objTotalResult.Per
                        Case 8
                            objTotalDay8.Hour += objTotalResult.Hour
                            objTotalDay8.Min += objTotalResult.Min
                            objTotalDay8.Per += objTotalResult.Per
                        Case 9
                            objTotalDay9.Hour += objTotalResult.Hour
                            objTotalDay9.Min += objTotalResult.Min
                            objTotalDay9.Per += objTotalResult.Per
                        Case 10
                            objTotalDay10.Hour += objTotalResult.Hour
                            objTotalDay10.Min += objTotalResult.Min
                            objTotalDay10.Per += objTotalResult.Per
                        Case 11
                            objTotalDay11.Hour += objTotalResult.Hour
                            objTotalDay11.Min += objTotalResult.Min
                            objTotalDay11.Per += objTotalResult.Per
                        Case 12
                            objTotalDay12.Hour += objTotalResult.Hour
                            objTotalDay12.Min += objTotalResult.Min
                            objTotalDay12.Per += objTotalResult.Per
                        Case 13
                            objTotalDay13.Hour += objTotalResult.Hour
                            objTotalDay13.Min += objTotalResult.Min
                            objTotalDay13.Per += objTotalResult.Per
                        Case 14
                            objTotalDay14.Hour += objTotalResult.Hour
                            objTotalDay14.Min += objTotalResult.Min
                            objTotalDay14.Per += objTotalResult.Per

                    End Select

                Next
                ' Prints the first days totals in bold. For example, entries of 3:45 and 2:30 on
                ' day 1 give Hour 5 and Min 75. Hours print as 5 + Truncate(75/60) = 6, padded to
                ' "06", and minutes as 75 - 60 = 15, giving "06:15". Per is the plain sum of the
                ' day's percentages followed by "%".
                For y As Integer = 1 To days
                    Select Case y
                        Case 1
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay1.Hour + Math.Truncate(objTotalDay1.Min / 60) > 9, objTotalDay1.Hour + Math.Truncate(objTotalDay1.Min / 60), "0" & objTotalDay1.Hour + Math.Truncate(objTotalDay1.Min / 60)) & ":" & IIf(objTotalDay1.Min > 59, objTotalDay1.Min - 60 * Math.Truncate(objTotalDay1.Min / 60), IIf(objTotalDay1.Min < 10, "0" & objTotalDay1.Min, objTotalDay1.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay1.Per & "%</b>")
                        Case 2
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay2.Hour + Math.Truncate(objTotalDay2.Min / 60) > 9, objTotalDay2.Hour + Math.Truncate(objTotalDay2.Min / 60), "0" & objTotalDay2.Hour + Math.Truncate(objTotalDay2.Min / 60)) & ":" & IIf(objTotalDay2.Min > 59, objTotalDay2.Min - 60 * Math.Truncate(objTotalDay2.Min / 60), IIf(objTotalDay2.Min < 10, "0" & objTotalDay2.Min, objTotalDay2.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay2.Per & "%</b>")
                        Case 3
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay3.Hour + Math.Truncate(objTotalDay3.Min / 60) > 9, objTotalDay3.Hour + Math.Truncate(objTotalDay3.Min / 60), "0" & objTotalDay3.Hour + Math.Truncate(objTotalDay3.Min / 60)) & ":" & IIf(objTotalDay3.Min > 59, objTotalDay3.Min - 60 * Math.Truncate(objTotalDay3.Min / 60), IIf(objTotalDay3.Min < 10, "0" & objTotalDay3.Min, objTotalDay3.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay3.Per & "%</b>")
                        Case 4
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay4.Hour + Math.Truncate(objTotalDay4.Min / 60) > 9, objTotalDay4.Hour + Math.Truncate(objTotalDay4.Min / 60), "0" & objTotalDay4.Hour + Math.Truncate(objTotalDay4.Min / 60)) & ":" & IIf(objTotalDay4.Min > 59, objTotalDay4.Min - 60 * Math.Truncate(objTotalDay4.Min / 60), IIf(objTotalDay4.Min < 10, "0" & objTotalDay4.Min, objTotalDay4.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay4.Per & "%</b>")
                        Case 5
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay5.Hour + Math.Truncate(objTotalDay5.Min / 60) > 9, objTotalDay5.Hour + Math.Truncate(objTotalDay5.Min / 60), "0" & objTotalDay5.Hour + Math.Truncate(objTotalDay5.Min / 60)) & ":" & IIf(objTotalDay5.Min > 59, objTotalDay5.Min - 60 * Math.Truncate(objTotalDay5.Min / 60), IIf(objTotalDay5.Min < 10, "0" & objTotalDay5.Min, objTotalDay5.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay5.Per & "%</b>")
                        Case 6
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay6.Hour + Math.Truncate(objTotalDay6.Min / 60) > 9, objTotalDay6.Hour + Math.Truncate(objTotalDay6.Min / 60), "0" & objTotalDay6.Hour + Math.Truncate(objTotalDay6.Min / 60)) & ":" & IIf(objTotalDay6.Min > 59, objTotalDay6.Min - 60 * Math.Truncate(objTotalDay6.Min / 60), IIf(objTotalDay6.Min < 10, "0" & objTotalDay6.Min, objTotalDay6.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay6.Per & "%</b>")
                        Case 7
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay7.Hour + Math.Truncate(objTotalDay7.Min / 60) > 9, objTotalDay7.Hour + Math.Truncate(objTotalDay7.Min / 60), "0" & objTotalDay7.Hour + Math.Truncate(objTotalDay7.Min / 60)) & ":" & IIf(objTotalDay7.Min > 59, objTotalDay7.Min - 60 * Math.Truncate(objTotalDay7.Min / 60), IIf(objTotalDay7.Min < 10, "0" & objTotalDay7.Min, objTotalDay7.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay7.Per & "%</b>")
                        Case 8
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay8.Hour + Math.Truncate(objTotalDay8.Min / 60) > 9, objTotalDay8.Hour + Math.Truncate(objTotalDay8.Min / 60), "0" & objTotalDay8.Hour + Math.Truncate(objTotalDay8.Min / 60)) & ":" & IIf(objTotalDay8.Min > 59, objTotalDay8.Min - 60 * Math.Truncate(objTotalDay8.Min / 60), IIf(objTotalDay8.Min < 10, "0" & objTotalDay8.Min, objTotalDay8.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay8.Per & "%</b>")
                        Case 9
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay9.Hour + Math.Truncate(objTotalDay9.Min / 60) > 9, objTotalDay9.Hour + Math.Truncate(objTotalDay9.Min / 60), "0" & objTotalDay9.Hour + Math.Truncate(objTotalDay9.Min / 60)) & ":" & IIf(objTotalDay9.Min > 59, objTotalDay9.Min - 60 * Math.Truncate(objTotalDay9.Min / 60), IIf(objTotalDay9.Min < 10, "0" & objTotalDay9.Min, objTotalDay9.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay9.Per & "%</b>")
                        Case 10
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay10.Hour + Math.Truncate(objTotalDay10.Min / 60) > 9, objTotalDay10.Hour + Math.Truncate(objTotalDay10.Min / 60), "0" & objTotalDay10.Hour + Math.Truncate(objTotalDay10.Min / 60)) & ":" & IIf(objTotalDay10.Min > 59, objTotalDay10.Min - 60 * Math.Truncate(objTotalDay10.Min / 60), IIf(objTotalDay10.Min < 10, "0" & objTotalDay10.Min, objTotalDay10.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay10.Per & "%</b>")
                        Case 11
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay11.Hour + Math.Truncate(objTotalDay11.Min / 60) > 9, objTotalDay11.Hour + Math.Truncate(objTotalDay11.Min / 60), "0" & objTotalDay11.Hour + Math.Truncate(objTotalDay11.Min / 60)) & ":" & IIf(objTotalDay11.Min > 59, objTotalDay11.Min - 60 * Math.Truncate(objTotalDay11.Min / 60), IIf(objTotalDay11.Min < 10, "0" & objTotalDay11.Min, objTotalDay11.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay11.Per & "%</b>")
                        Case 12
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay12.Hour + Math.Truncate(objTotalDay12.Min / 60) > 9, objTotalDay12.Hour + Math.Truncate(objTotalDay12.Min / 60), "0" & objTotalDay12.Hour + Math.Truncate(objTotalDay12.Min / 60)) & ":" & IIf(objTotalDay12.Min > 59, objTotalDay12.Min - 60 * Math.Truncate(objTotalDay12.Min / 60), IIf(objTotalDay12.Min < 10, "0" & objTotalDay12.Min, objTotalDay12.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay12.Per & "%</b>")
                        Case 13
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay13.Hour + Math.Truncate(objTotalDay13.Min / 60) > 9, objTotalDay13.Hour + Math.Truncate(objTotalDay13.Min / 60), "0" & objTotalDay13.Hour + Math.Truncate(objTotalDay13.Min / 60)) & ":" & IIf(objTotalDay13.Min > 59, objTotalDay13.Min - 60 * Math.Truncate(objTotalDay13.Min / 60), IIf(objTotalDay13.Min < 10, "0" & objTotalDay13.Min, objTotalDay13.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay13.Per & "%</b>")
                        Case 14
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Hours"), Label).Text = ("<b>" & IIf(objTotalDay14.Hour + Math.Truncate(objTotalDay14.Min / 60) > 9, objTotalDay14.Hour + Math.Truncate(objTotalDay14.Min / 60), "0" & objTotalDay14.Hour + Math.Truncate(objTotalDay14.Min / 60)) & ":" & IIf(objTotalDay14.Min > 59, objTotalDay14.Min - 60 * Math.Truncate(objTotalDay14.Min / 60), IIf(objTotalDay14.Min < 10, "0" & objTotalDay14.Min, objTotalDay14.Min)) & "</b>")
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & y & "Per"), Label).Text = ("<b>" & objTotalDay14.Per & "%</b>")
                    End Select
                Next
                ' A day whose summed hours and minutes are both zero has its whole column hidden,
                ' header included; day n is column n + 5. All 14 days are checked, so in a 7-day
                ' view columns 13 to 19 are always hidden, since no entry gets an Index above 7.
                If objTotalDay1.Hour = 0 And objTotalDay1.Min = 0 Then Grd.Columns(6).Visible = False
                If objTotalDay2.Hour = 0 And objTotalDay2.Min = 0 Then Grd.Columns(7).Visible = False
                If objTotalDay3.Hour = 0 And objTotalDay3.Min = 0 Then Grd.Columns(8).Visible = False
                If objTotalDay4.Hour = 0 And objTotalDay4.Min = 0 Then Grd.Columns(9).Visible = False
                If objTotalDay5.Hour = 0 And objTotalDay5.Min = 0 Then Grd.Columns(10).Visible = False
                If objTotalDay6.Hour = 0 And objTotalDay6.Min = 0 Then Grd.Columns(11).Visible = False
                If objTotalDay7.Hour = 0 And objTotalDay7.Min = 0 Then Grd.Columns(12).Visible = False
                If objTotalDay8.Hour = 0 And objTotalDay8.Min = 0 Then Grd.Columns(13).Visible = False
                If objTotalDay9.Hour = 0 And objTotalDay9.Min = 0 Then Grd.Columns(14).Visible = False
                If objTotalDay10.Hour = 0 And objTotalDay10.Min = 0 Then Grd.Columns(15).Visible = False
                If objTotalDay11.Hour = 0 And objTotalDay11.Min = 0 Then Grd.Columns(16).Visible = False
                If objTotalDay12.Hour = 0 And objTotalDay12.Min = 0 Then Grd.Columns(17).Visible = False
                If objTotalDay13.Hour = 0 And objTotalDay13.Min = 0 Then Grd.Columns(18).Visible = False
                If objTotalDay14.Hour = 0 And objTotalDay14.Min = 0 Then Grd.Columns(19).Visible = False
            Else
                Dim objTimesheetDetail As New TTS.TimesheetDetail
                Dim arrTimesheetDetailTimes As New ArrayList
                ' Each detail row carries its TimesheetDetailId in the LabTimesheetDetailId label.
                ' It is used to reload the full detail with its client, project, task, cost center
                ' and work type names.
                objTimesheetDetail = objTimesheetDetails.GetById(DirectCast(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text)

                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    DirectCast(Grd.Rows(i).FindControl("LabClientName"), Label).Text = objTimesheetDetail.Client.ClientName
                End If
                DirectCast(Grd.Rows(i).FindControl("LabPojectName"), Label).Text = objTimesheetDetail.Project.ProjectName
                DirectCast(Grd.Rows(i).FindControl("LabTaskName"), Label).Text = objTimesheetDetail.Task.TaskName
                If objTimesheetSetup.ShowCostCenterinTimeSheet = True Then
                    DirectCast(Grd.Rows(i).FindControl("LabCostCenterName"), Label).Text = objTimesheetDetail.CostCenter.Name
                End If
                If objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then
                    DirectCast(Grd.Rows(i).FindControl("LabWorkTypeName"), Label).Text = objTimesheetDetail.WorkType.Name
                End If
                ' Fetches this detail's time entries within the user's account; each entry is then
                ' placed in at most one day column.
                arrTimesheetDetailTimes = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, Nothing, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objUser.AccountId.ToString, "", "", "", "", "TimesheetDate", "", True, "", Nothing, Nothing)


                For Each objTimesheetDetailTime As TTS.TimesheetDetailTime In arrTimesheetDetailTimes
                    ' An entry belongs to day j when its TimesheetDate equals StartDate plus j - 1
                    ' days. The comparison is exact DateTime equality, so an entry outside the
                    ' first days days, or one whose date differs by any time part, fills no cell
                    ' and is not totalled.
                    For j As Integer = 1 To days
                        If objTimesheetDetail.Timesheet.StartDate.AddDays(j - 1) = objTimesheetDetailTime.TimesheetDate Then

                            If objTimesheetSetup.ShowClockStartEnd = True Then
                                DirectCast(Grd.Rows(i).FindControl("LabDay" & j & "In"), Label).Text = objTimesheetDetailTime.TimeIn.ToString("HH:mm")
                                DirectCast(Grd.Rows(i).FindControl("LabDay" & j & "Out"), Label).Text = objTimesheetDetailTime.TimeOut.ToString("HH:mm")
                            End If
                            Dim oneCellTime As String = objTimesheetDetailTime.Duration
                            ' Appending ".00" guarantees a second element for whole durations. 8
                            ' becomes "8.00" and splits into "8" and "00"; 12.45 becomes
                            ' "12.45.00" and splits into "12", "45" and "00". The split expects
                            ' the string form to use "." as its decimal separator.
                            Dim oneCellTimes() As String = (oneCellTime & ".00").Split(".")

                            Dim objTimeData As New TimeData
                            ' Hour and Min are assigned from the split strings through implicit
                            ' conversion, so the parts must be numeric.
                            objTimeData.Hour = oneCellTimes(0)
                            objTimeData.Min = oneCellTimes(1)
                            objTimeData.Index = j
                            ' Per keeps the entry's percentage and is summed into the Total row
                            ' even when ShowCompletedProjectinTimesheet leaves the detail cell
                            ' empty.
                            objTimeData.Per = objTimesheetDetailTime.PersentageCompleted
                            arr.Add(objTimeData)
                            If objTimesheetSetup.ShowCompletedProjectinTimesheet = True Then
                                DirectCast(Grd.Rows(i).FindControl("LabDay" & j & "Per"), Label).Text = (objTimesheetDetailTime.PersentageCompleted & "%")
                            End If

                            ' Hours below 10 get a leading zero; minutes are shown exactly as
                            ' written after the dot, e.g. "08:00" or "12:45".
                            DirectCast(Grd.Rows(i).FindControl("LabDay" & j & "Hours"), Label).Text = (IIf(oneCellTimes(0) > 9, oneCellTimes(0), "0" & oneCellTimes(0)) & ":" & oneCellTimes(1))
                            ' With geo map on, a day link is enabled only when both coordinates
                            ' are non-empty. It opens MapView.aspx in a 500 by 500 window with
                            ' cord set to latitude and longitude joined by "$".
                            If objTimesheetSetup.UseGeoMap = True Then
                                If objTimesheetDetailTime.Latitude <> "" And objTimesheetDetailTime.Longitude <> "" Then
                                    DirectCast(Grd.Rows(i).FindControl("HP" & j), HyperLink).Enabled = True
                                    DirectCast(Grd.Rows(i).FindControl("HP" & j), HyperLink).NavigateUrl = String.Format("javascript:window.open('MapView.aspx?cord={0}','GeoMap','width=500,height=500')", objTimesheetDetailTime.Latitude & "$" & objTimesheetDetailTime.Longitude)
                                Else
                                    ' Without coordinates the link keeps its markup state, and
                                    ' leaving the day loop here ends the search for this entry as
                                    ' the later Exit For would.
                                    Exit For
                                End If
                            Else
                                ' With geo map off, this day's map link is hidden on the detail
                                ' row.
                                DirectCast(Grd.Rows(i).FindControl("HP" & j), HyperLink).Visible = False
                            End If
                            ' One entry fills one day, so the scan over days stops at the first
                            ' match.
                            Exit For
                        End If
                    Next
                Next
            End If
            ' The Total row never shows map links, for any of the 14 days.
            If i = Grd.Rows.Count - 1 Then

                DirectCast(Grd.Rows(i).FindControl("HP1"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP2"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP3"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP4"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP5"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP6"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP7"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP8"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP9"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP10"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP11"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP12"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP13"), HyperLink).Visible = False
                DirectCast(Grd.Rows(i).FindControl("HP14"), HyperLink).Visible = False
            End If

        Next

    End Sub

    ''' <summary>
    ''' Binds the time entries for the timesheet, narrowed to one detail when strTimesheetDetailId
    ''' is set and limited to the user's account, straight to grdComments.
    ''' </summary>
    Private Sub FillGridComments()
        Dim arr As New ArrayList

        arr = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", strTimesheetDetailId, Nothing, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objUser.AccountId.ToString, "", "", "", "", "", strTimesheetId, False, "", Nothing, Nothing)

        grdComments.DataSource = arr
        grdComments.DataBind()
        Dim objTimesheetDetailTime As New TTS.TimesheetDetailTime

    End Sub

    ''' <summary>
    ''' Returns to the approval list without saving anything, since the page only displays data.
    ''' </summary>
    Private Sub btnback_Click(sender As Object, e As EventArgs) Handles btnback.Click
        Response.Redirect("TimesheetApproval.aspx")
    End Sub
    ''' <summary>
    ''' Formats a decimal duration the same way as the detail cells. 8 gives "08:00" and 12.45 gives
    ''' "12:45", with the first part compared to 9 through implicit numeric conversion.
    ''' </summary>
    Public Function GetTimeFormat(ByVal dcDuration As Decimal) As String
        Dim strDuration As String = dcDuration
        Dim strDurations() As String = (strDuration & ".00").Split(".")
        Return (IIf(strDurations(0) > 9, strDurations(0), "0" & strDurations(0)) & ":" & strDurations(1))
    End Function
End Class
