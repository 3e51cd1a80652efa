' Handles the Timesheet page's Add Row and Copy actions for the selected employee and the week
' held in ViewState("startday") and ViewState("EndDay"). Adding a row finds the week's timesheet,
' either from ViewState("TimesheetId") or by a lookup that then stores its id. It saves a blank
' detail, rebinds the grid with one extra empty row, and applies the button, column and
' working-day visibility rules. If there is no timesheet, a grid of unsaved placeholder rows is
' built and only saving or copying is offered. Copying clones another week's timesheet, details
' and times into this week, then deletes what the week held before.
Imports System.Web.UI.WebControls
Imports TTS

Partial Public Class Timesheet
    Inherits System.Web.UI.Page


    Private Sub btnAddRow_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnAddRow.Click
        Dim dtblTimesheet As New DataTable
        Dim rowT As DataRow
        Dim rowTimeOff1 As DataRow
        Dim rowTimeOff2 As DataRow
        Dim rowTotal As DataRow
        Dim icount As Integer
        Dim rowSpace As DataRow
        Dim iRow As Integer

        ' Sorting on TimesheetId decides which timesheet becomes Rows(0) in the lookup result when
        ' more than one matches the employee and week.
        Dim strSortFields() As String = {"tblTimesheet.TimesheetId"}


        Try
            ' ViewState("TimesheetId") survives postbacks, so once set, later clicks skip the
            ' lookup and add to the same timesheet.
            If Not ViewState("TimesheetId") Is Nothing Then
                ' Add New row to current timesheet
                AddTimesheetDetail(ViewState("TimesheetId"))
                ' The blank detail is saved before dt is refreshed and bound. A further DataRow is
                ' then appended to dt but never saved.
                UpdateDatetable(dt)
                ' Add New Row to Data table
                rowT = dt.NewRow
                dt.Rows.Add(rowT)
                ' bind datatable to  data Grid
                Grd.DataSource = dt
                Grd.DataBind()

                ' hide Imagebutton
                CType(Grd.Rows(Grd.Rows.Count - 2).FindControl("imgItemDel"), ImageButton).Visible = False
                ' The delete image button is hidden on the second- and third-last grid rows, and
                ' the frozen rows are set only after DataBind has created the grid rows.
                CType(Grd.Rows(Grd.Rows.Count - 3).FindControl("imgItemDel"), ImageButton).Visible = False
                FreezeRow()

                ' Add more data to Dropdownlist
                AddDescription()
                ' Add more data to Dropdownlist
                FillGridDropdown()

                btnCopy.Visible = True
                btnDelete.Visible = True


                ' If today's date is in the range of start day and end day of selected timesheet then show Start button
                Dim dtTimesheetDay As DateTime
                Dim dtNow As DateTime

                dtTimesheetDay = ViewState("startday")
                ' Now is converted to the employee's own time zone, taken from the session
                ' employee, so "today" matches the employee's calendar rather than the server's.
                dtNow = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                ' ToShortDateString drops the time of day, and VB converts the string back to a
                ' date for each comparison. The timer button therefore shows when today falls
                ' between the start and end day, both days included. Example: a week from Monday
                ' to Sunday shows it on Sunday at 23:00 local time.
                If dtTimesheetDay <= dtNow.ToShortDateString And TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString() <= CDate(ViewState("EndDay")) Then
                    btnStartTimer.Visible = True
                End If
                btnSubmit.Visible = True
                btnSubmitDown.Visible = True
                btnAudit.Visible = True
                btnPrint.Visible = True

                ' Keep the current week after saving
                SetValue(ViewState("TimesheetId"))
            Else
                ' Check whether timesheet exist
                dtblTimesheet = objTimesheets.GetTimesheetDataTable(True, "", ddEmployee.SelectedValue, ViewState("startday"), ViewState("EndDay"), #1/1/1900#, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strSortFields, Nothing, "")
                ' If exist timesheet
                If dtblTimesheet.Rows.Count > 0 Then
                    ' The id is stored as a string so that AddTimesheetDetail and SetValue get the
                    ' same value as in the first branch.
                    ViewState("TimesheetId") = dtblTimesheet.Rows(0)("TimesheetId").ToString

                    ' Add New row to current timesheet
                    AddTimesheetDetail(ViewState("TimesheetId"))
                    UpdateDatetable(dt)
                    ' Add New Row to Data table
                    rowT = dt.NewRow
                    dt.Rows.Add(rowT)
                    ' bind datatable to  data Grid
                    Grd.DataSource = dt
                    Grd.DataBind()

                    ' hide Imagebutton
                    CType(Grd.Rows(Grd.Rows.Count - 2).FindControl("imgItemDel"), ImageButton).Visible = False
                    CType(Grd.Rows(Grd.Rows.Count - 3).FindControl("imgItemDel"), ImageButton).Visible = False
                    FreezeRow()

                    ' Add more data to Dropdownlist
                    AddDescription()
                    ' Add more data to Dropdownlist
                    FillGridDropdown()

                    btnCopy.Visible = True
                    btnDelete.Visible = True
                    Dim dtTimesheetDay1 As DateTime
                    Dim dtNow As DateTime

                    dtTimesheetDay1 = ViewState("startday")
                    dtNow = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    Dim b_CanstartTimersheet As Boolean
                    ' This is the same inclusive date-window test as in the first branch, split
                    ' into a start-day flag and an end-day check.
                    If (dtTimesheetDay1 <= dtNow.ToShortDateString()) Then
                        b_CanstartTimersheet = True
                    Else
                        b_CanstartTimersheet = False
                    End If

                    dtNow = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    If (b_CanstartTimersheet And dtNow.ToShortDateString() <= CDate(ViewState("EndDay"))) Then

                        btnStartTimer.Visible = True
                    End If
                    btnSubmit.Visible = True
                    btnSubmitDown.Visible = True
                    btnAudit.Visible = True
                    btnPrint.Visible = True

                    ' Keep the current week after saving
                    SetValue(ViewState("TimesheetId"))

                Else
                    ' Create New Timesheet
                    ' Load data with space rows
                    dt = objTimesheetDetails.GetTimesheetDetailDataTable(True, "", "00000000-0000-0000-0000-000000000000", "", "", "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", "")
                    ' add space row
                    For iRow = 1 To Grd.Rows.Count - 2
                        rowSpace = dt.NewRow
                        rowSpace("StatusName") = "Not Submitted"
                        dt.Rows.Add(rowSpace)
                    Next

                    ' The last three rows added are two untitled rows and a final row. These are
                    ' the second- and third-last rows whose delete buttons are hidden below, and
                    ' the last row.
                    rowTimeOff1 = dt.NewRow
                    dt.Rows.Add(rowTimeOff1)

                    rowTimeOff2 = dt.NewRow
                    dt.Rows.Add(rowTimeOff2)

                    rowTotal = dt.NewRow
                    dt.Rows.Add(rowTotal)

                    Grd.DataSource = dt
                    Grd.DataBind()

                    ' hide Imagebutton
                    CType(Grd.Rows(Grd.Rows.Count - 2).FindControl("imgItemDel"), ImageButton).Visible = False
                    CType(Grd.Rows(Grd.Rows.Count - 3).FindControl("imgItemDel"), ImageButton).Visible = False
                    FreezeRow()

                    ' Add more data to Dropdownlist
                    AddDescription()
                    ' Add more data to Dropdownlist
                    FillGridDropdown()

                    btnCopy.Visible = True
                    ' No timesheet is stored for this week yet, so delete, submit, timer, audit
                    ' and print stay hidden. Save, the copy-date fields and grid editing are
                    ' enabled instead.
                    btnDelete.Visible = False
                    btnStartTimer.Visible = False
                    btnSubmit.Visible = False
                    btnSubmitDown.Visible = False
                    ' Enable copy field for Timesheet existing
                    txtCopyDate.Visible = True
                    cv__CopyDate.Enabled = True
                    ce_CopyDate.Enabled = True

                    btnUnSubmit.Visible = False
                    btnUnSubmitDown.Visible = False
                    btnSave.Visible = True
                    btnSaveDown.Visible = True
                    Grd.Enabled = True
                    btnAudit.Visible = False
                    txtDescription.Enabled = True
                    txtTimeEntryDate.Enabled = True
                    btnPrint.Visible = False
                End If
            End If

            ' The timesheet setup flags run after every branch, so they can hide columns and the
            ' Copy button whatever the branches set.
            If objTimesheetSetup.ShowClockStartEnd = False Then
                HideClockStartEnd()
            End If

            If objTimesheetSetup.ShowClientinTimesheet = False Then
                HideClientName()
            End If

            If objTimesheetSetup.ShowDescriptioninWeekView = False Then
                HideDescriptioninWeekView()
            End If

            If objTimesheetSetup.ShowWorkTypeinTimeSheet = False Then
                HideWorkTypeName()
            End If

            If objTimesheetSetup.ShowCostCenterinTimeSheet = False Then
                HideCostCenterName()
            End If
            If Not objTimesheetSetup.ShowCopyTimesheetButton Then
                btnCopy.Visible = False
            End If
            If Not objTimesheetSetup.ShowTaskPercentageInTimesheet Then
                HideTaskPercentage()
            End If

            ' Get Detail  hidden columns (If necessary)
            Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
                Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd"
                Case Else
                    ' Grid columns 12 to 18 stay visible only for the one period type matched
                    ' above. Every other period type hides them.
                    For icount = 12 To 18
                        Me.Grd.Columns(icount).Visible = False
                    Next
            End Select

            ' Get Week hidden columns (If necessary)
            For icount = 5 To Me.columnLimit

                ' Get day of weekname from header
                Select Case Me.Grd.Columns(icount).HeaderText.Substring(0, 3)
                    Case "Mon"
                        If Not objWorkingDayType.WorkingDayMonday Then Me.Grd.Columns(icount).Visible = False
                    Case "Tue"
                        If Not objWorkingDayType.WorkingDayTuesday Then Me.Grd.Columns(icount).Visible = False
                    Case "Wed"
                        If Not objWorkingDayType.WorkingDayWednesday Then Me.Grd.Columns(icount).Visible = False
                    Case "Thu"
                        If Not objWorkingDayType.WorkingDayThursday Then Me.Grd.Columns(icount).Visible = False
                    Case "Fri"
                        If Not objWorkingDayType.WorkingDayFriday Then Me.Grd.Columns(icount).Visible = False
                    Case "Sat"
                        If Not objWorkingDayType.WorkingDaySaturday Then Me.Grd.Columns(icount).Visible = False
                    Case "Sun"
                        If Not objWorkingDayType.WorkingDaySunday Then Me.Grd.Columns(icount).Visible = False
                End Select
            Next
        Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub


    ''' <summary>
    ''' Saves one empty detail line under the given timesheet id. Its hours and duration are zero,
    ''' and its client, project, task and related keys are left unset. Its creator, account and time
    ''' stamps come from the session employee and that employee's time zone.
    ''' </summary>
    Private Sub AddTimesheetDetail(ByVal strTimesheetId As String)

        Dim objTimesheetDetail As TTS.TimesheetDetail
        Try

            objTimesheetDetail = New TTS.TimesheetDetail
            objTimesheetDetail.AbsenceTypeId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.AccountId = Session("ses_objEmployee").AccountId
            objTimesheetDetail.BillableHours = 0
            objTimesheetDetail.ClientId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.CostCenterId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.CreatedById = Session("ses_objEmployee").EmployeeId
            objTimesheetDetail.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheetDetail.NonBillableHours = 0
            objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheetDetail.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
            objTimesheetDetail.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.TaskId = New Guid("00000000-0000-0000-0000-000000000000")
            ' The Guid constructor throws when strTimesheetId is not in Guid format. The Catch
            ' then redirects to the error page.
            objTimesheetDetail.TimesheetId = New Guid(strTimesheetId)
            objTimesheetDetail.TotalDuration = 0
            objTimesheetDetail.WorkTypeId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetails.Save(objTimesheetDetail, False, True)

        Catch ex As Exception

            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Copies the timesheet covering the date typed in txtCopyDate into the week shown. An empty
    ''' box only shows labCopyDate with whatever text it holds. UpdateDescription runs whether or
    ''' not a copy happened.
    ''' </summary>
    Private Sub btnCopy_Click(sender As Object, e As System.EventArgs) Handles btnCopy.Click
        If txtCopyDate.Text.Length > 0 Then

            Dim objTimesheetCopy As New TTS.Timesheet
            ' CDate parses the typed text with the current culture's date format. The lookup
            ' returns the timesheet whose range contains that date, for this account and employee.
            objTimesheetCopy = objTimesheets.GetTimesheetByDate(CDate(txtCopyDate.Text), Session("ses_objEmployee").AccountId.ToString, ddEmployee.SelectedValue)
            ' A copy is made only when the returned timesheet's id differs from the value compared
            ' here. Otherwise the not-found message is shown and nothing is cleared.
            If objTimesheetCopy.TimesheetId.ToString <> "00000000-0000-0000-0000-000000000000" Then

                ' The page values are cleared before copying, and DateRange runs afterwards to
                ' show the week again.
                ClearValue(True)
                CopyTimesheet(objTimesheetCopy)

                DateRange()
            Else
                labCopyDate.Text = "Unable to copy the data due to no record found on source date range"
                labCopyDate.Visible = True
            End If

        Else
            labCopyDate.Visible = True
        End If

        UpdateDescription()
    End Sub

    ''' <summary>
    ''' Rebuilds the current week from a source timesheet. A new timesheet is saved first, then each
    ''' detail and each detail's time entries are saved with fresh ids, new status values, the
    ''' current user and local time stamps. Only after all of that are the week's earlier timesheets
    ''' deleted.
    ''' </summary>
    Private Sub CopyTimesheet(ByVal objTimesheetCopy As TTS.Timesheet)
        Dim objTimesheetDetailCopy As TTS.TimesheetDetail
        Dim objTimesheetDetailTime As TimesheetDetailTime
        Dim objTimesheetDetailTimeCopy As TimesheetDetailTime
        Dim arlTimesheetDetailTime As ArrayList
        Dim arlExistingTimesheets As ArrayList
        Dim objExistingTimesheet As TTS.Timesheet

        Try

            ' Every timesheet already stored for the current week and employee is deleted after
            ' the copy is saved, so a copy replaces the week rather than merging into it.
            arlExistingTimesheets = objTimesheets.GetTimesheetByDateArrayList(ViewState("startday"), ViewState("EndDay"), Session("ses_objEmployee").AccountId.ToString, ddEmployee.SelectedValue)


            'Save the timesheet
            Dim objTimesheetNew As New TTS.Timesheet
            Dim arlTimesheetDetails As New ArrayList
            Dim rowcounter As Integer

            ' Every detail of the source timesheet is fetched once up front, filtered by the
            ' source timesheet id and its account.
            arlTimesheetDetails = objTimesheetDetails.GetTimesheetDetails(True, "", objTimesheetCopy.TimesheetId.ToString, "", "", "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", objTimesheetCopy.AccountId.ToString, "", "", "", "", "", "", "", "", "", "")

            ' The clone gets a new id so that saving it inserts a new record. It also gets the
            ' current week's start and end dates in place of the source dates.
            objTimesheetNew = objTimesheetCopy.Copy(True)
            objTimesheetNew.TimesheetId = Guid.NewGuid
            objTimesheetNew.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
            objTimesheetNew.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheetNew.CreatedById = Session("ses_objEmployee").EmployeeId
            objTimesheetNew.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheetNew.EndDate = ViewState("EndDay")
            objTimesheetNew.StartDate = ViewState("startday")
            ' Save returns the stored object, and its TimesheetId becomes the parent of every
            ' copied detail below.
            objTimesheetNew = objTimesheets.Save(objTimesheetNew, True, True)

            'Save timesheetDetails

            For rowcounter = 0 To arlTimesheetDetails.Count - 1

                'Create a timsheetdetail for each
                objTimesheetDetailCopy = New TTS.TimesheetDetail
                arlTimesheetDetailTime = New ArrayList

                ' A detail's time entries are read with the source detail's id, before the copy
                ' replaces TimesheetDetailId with a new Guid.
                arlTimesheetDetailTime = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", CType(arlTimesheetDetails(rowcounter), TTS.TimesheetDetail).TimesheetDetailId.ToString, 0, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", CType(arlTimesheetDetails(rowcounter), TTS.TimesheetDetail).AccountId.ToString, "", "", "", "", "", "", True, "", 0, 0)
                objTimesheetDetailCopy = CType(arlTimesheetDetails(rowcounter), TTS.TimesheetDetail).Copy(True)
                objTimesheetDetailCopy.TimesheetDetailId = Guid.NewGuid
                objTimesheetDetailCopy.TimesheetId = objTimesheetNew.TimesheetId
                objTimesheetDetailCopy.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
                objTimesheetDetailCopy.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetailCopy.CreatedById = Session("ses_objEmployee").EmployeeId
                objTimesheetDetailCopy.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetailCopy = objTimesheetDetails.Save(objTimesheetDetailCopy, True, True)


                For Each objTimesheetDetailTime In arlTimesheetDetailTime


                    objTimesheetDetailTimeCopy = New TimesheetDetailTime
                    objTimesheetDetailTimeCopy = objTimesheetDetailTime.Copy(True)
                    objTimesheetDetailTimeCopy.TimesheetDetailTimeId = Guid.NewGuid
                    objTimesheetDetailTimeCopy.TimesheetDetailId = objTimesheetDetailCopy.TimesheetDetailId
                    objTimesheetDetailTimeCopy.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                    objTimesheetDetailTimeCopy.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objTimesheetDetailTimeCopy.CreatedById = Session("ses_objEmployee").EmployeeId
                    objTimesheetDetailTimeCopy.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    ' Each time entry is moved to the same weekday in the current week, keeping a
                    ' second-week offset where the source period has one.
                    objTimesheetDetailTimeCopy.TimesheetDate = GetDatebyWeekDay(objTimesheetDetailTime.TimesheetDate, objTimesheetCopy.StartDate)
                    objTimesheetDetailTimes.Save(objTimesheetDetailTimeCopy, False, True)

                Next
            Next

            ' Remove from database
            For Each objExistingTimesheet In arlExistingTimesheets
                DeleteRecords(objExistingTimesheet.TimesheetId.ToString)
            Next

            ' The timesheet the page was showing is removed too, whether or not the date lookup
            ' above returned it.
            If Not ViewState("TimesheetId") Is Nothing Then
                DeleteRecords(ViewState("TimesheetId"))
            End If

        Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException

            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Maps a date from the source period onto the current period, which starts at
    ''' ViewState("startday"). It finds the forward offset from the current start's weekday to the
    ''' copied date's weekday, in the range 0 to 6. Dates more than six days after the source start
    ''' get seven extra days.
    ''' </summary>
    Private Function GetDatebyWeekDay(ByVal dtDateCopy As DateTime, ByVal dtTimesheetStartDate As DateTime) As DateTime


        Dim iDateDayCopy As Integer
        Dim iDateDayCurrent As Integer
        Dim ix As Integer
        Dim dtmStartOfWeekCurrent As DateTime
        dtmStartOfWeekCurrent = Me.ViewState("startday")


        ' DateDiff counts whole days from the source start to the copied date. A value of 7 or
        ' more means the date lies in a second week of the source period.
        If DateDiff(DateInterval.Day, dtTimesheetStartDate, dtDateCopy) > 6 Then

            iDateDayCopy = dtDateCopy.DayOfWeek
            iDateDayCurrent = dtmStartOfWeekCurrent.DayOfWeek
            ' Example: the current week starts on Monday (1) and the copied date is a Wednesday
            ' (3) in week two. That gives (3 - 1 + 7) Mod 7 + 7 = 9, which is the second
            ' Wednesday.
            ix = (iDateDayCopy - iDateDayCurrent + 7) Mod 7 + 7

            dtmStartOfWeekCurrent = dtmStartOfWeekCurrent.AddDays(ix)

        Else

            iDateDayCopy = dtDateCopy.DayOfWeek
            iDateDayCurrent = dtmStartOfWeekCurrent.DayOfWeek
            ' Adding 7 before Mod keeps the offset non-negative. Example: the current start is
            ' Monday (1) and the copied date is a Sunday (0). That gives (0 - 1 + 7) Mod 7 = 6,
            ' the Sunday ending the week.
            ix = (iDateDayCopy - iDateDayCurrent + 7) Mod 7

            dtmStartOfWeekCurrent = dtmStartOfWeekCurrent.AddDays(ix)


        End If

        Return dtmStartOfWeekCurrent
    End Function


End Class
