' Moves a daily timesheet view one day forward or back and re-derives the page state that depends
' on the shown day. Both click handlers shift the date in labDate. When the new day leaves the
' stored period window (ViewState "startday" to "EndDay"), they slide that window by one whole
' period. They then redraw the header, decide whether the timer button shows, reload attendance,
' apply the lock rules measured from ViewState "StartDateForLock", and finish with
' CheckWorkingDay. InitialValue runs the same checks for the current day without moving the date
' or the window. CheckWorkingDay must run last because it reads the Grd.Enabled value that the
' lock step has just set.
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Advances the page by one day. Nothing happens unless a period start is already stored in
    ''' ViewState, so "startday", "EndDay" and "StartDateForLock" must be set before this handler
    ''' can do anything. All three are read below as dates.
    ''' </summary>
    Private Sub imgNext_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgNext.Click

        If Not Me.ViewState("startday") = Nothing Then

            ' The employee selection is captured before any clearing or reloading so it can be put
            ' back at the end of the handler.
            Dim EmployeeID As String
            EmployeeID = ddEmployee.SelectedValue

            ''-------------click next button ------------------
            ClearValue(True, "Next")
            FillTimesheetStatusRadioList()

            ' The date round-trips through CDate and ToShortDateString, so it is parsed and
            ' written in the current culture's short date format. Every later comparison reads it
            ' back the same way. Because the step is exactly one day, the new day can lie at most
            ' one day outside the current window.
            labDate.Text = CDate(labDate.Text).AddDays(1).ToShortDateString


            ' Period type whose window spans seven days. One shift of seven days is enough to
            ' bring the new day back inside. Example: with a window D..D+6 and the current day
            ' D+6, Next gives D+7, which is outside, so startday becomes D+7 and EndDay becomes
            ' D+13. A period type that matches neither ID never moves the window.
            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "08098381-335f-4a03-b224-e7a19e1d6aa0" Then
                If Not (CDate(labDate.Text) >= CDate(Me.ViewState("startday")) And CDate(labDate.Text) <= CDate(Me.ViewState("EndDay"))) Then
                    ''-----------------------Update startday header------------------------------- 
                    Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(7).ToShortDateString
                    ' EndDay is computed from the startday value just stored, so the assignment
                    ' above must come first; swapping them would leave EndDay a period behind.
                    Me.ViewState("EndDay") = CDate(Me.ViewState("startday")).AddDays(6).ToShortDateString
                End If
            ElseIf objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                '''''''------------- two week ------------------------------------

                If Not (CDate(labDate.Text) >= CDate(Me.ViewState("startday")) And CDate(labDate.Text) <= CDate(Me.ViewState("EndDay"))) Then
                    ''-----------------------Update startday header------------------------------- 
                    Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(14).ToShortDateString
                    ' Two-week windows follow the same rule with fourteen days. Example: with a
                    ' window D..D+13, stepping from D+13 to D+14 moves startday to D+14 and EndDay
                    ' to D+27.
                    Me.ViewState("EndDay") = CDate(Me.ViewState("startday")).AddDays(13).ToShortDateString
                End If
            End If


            ' Runs after the window update so that the header is drawn for the period the new day
            ' belongs to.
            SetHeader()


            ' With no timesheet object loaded, the timer button keeps whatever visibility it
            ' already had from earlier requests.
            If Not objTimesheet Is Nothing Then
                ' Only two specific status IDs allow the timer at all. Any other status hides it,
                ' whatever the date.
                If objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                    ' The timer is offered only when today's date lies within startday..EndDay,
                    ' both ends inclusive. Today is taken by converting the server's Now into the
                    ' session employee's own time zone and cutting it to a date. Example: if it is
                    ' already the next day in the employee's zone but not on the server, the
                    ' employee's date is the one compared.
                    If CDate(Me.ViewState("startday")) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) And CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CDate(Me.ViewState("EndDay")) Then
                        btnStartTimer.Visible = True
                    Else
                        btnStartTimer.Visible = False
                    End If
                Else
                    btnStartTimer.Visible = False
                End If
            End If

            upAddIn.Visible = False
            ' Attendance values are cleared before the grid is refilled, so nothing from the
            ' previous day stays on screen.
            ClearValueEmployeeAttendance()
            DataGridEmployeeAttendance()

            ' Reapplies the selection captured at the start, so the same employee stays picked
            ' whatever the calls above did to the dropdown.
            ddEmployee.SelectedValue = EmployeeID

            ' With LockAllNextTimesheets set, only the period whose start equals StartDateForLock
            ' stays editable. Any other startday, earlier or later, disables the grid and every
            ' edit button. Both sides are parsed as dates, so formatting differences in the stored
            ' strings do not matter.
            If objWorkingDayType.LockAllNextTimesheets = True Then
                If Not CDate(Me.ViewState("startday").ToString) = CDate(Me.ViewState("StartDateForLock").ToString) Then
                    Grd.Enabled = False
                    btnAudit.Enabled = False
                    btnDelete.Enabled = False
                    btnSave.Enabled = False
                    btnSaveDown.Enabled = False
                    btnSubmit.Enabled = False
                    btnSubmitDown.Enabled = False
                    btnUnSubmit.Enabled = False
                    btnUnSubmitDown.Enabled = False
                    btnAddRow.Enabled = False
                Else
                    ' Re-enabling is needed because the WebControl Enabled state is kept across
                    ' postbacks. A lock applied on an earlier move would otherwise carry over into
                    ' an open period.
                    Grd.Enabled = True
                    btnAudit.Enabled = True
                    btnDelete.Enabled = True
                    btnSave.Enabled = True
                    btnSaveDown.Enabled = True
                    btnSubmit.Enabled = True
                    btnSubmitDown.Enabled = True
                    btnUnSubmit.Enabled = True
                    btnUnSubmitDown.Enabled = True
                    btnAddRow.Enabled = True
                End If
            Else
                ' Otherwise a nonzero LockAllPeriodExceptNext keeps that many periods after the
                ' lock period open. Zero skips this step and leaves the controls as the last
                ' request set them.
                If objWorkingDayType.LockAllPeriodExceptNext <> 0 Then

                    Dim LockDate As DateTime
                    LockDate = CDate(Me.ViewState("StartDateForLock").ToString)

                    Dim LockDay As Integer
                    ' The period count is converted into days. Example: a value of 2 on weekly
                    ' periods gives LockDay 14, so the periods starting at lock+7 and lock+14 stay
                    ' editable and the one at lock+21 is disabled. On the two-week type, the same
                    ' value gives 28 days.
                    LockDay = objWorkingDayType.LockAllPeriodExceptNext * 7
                    If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                        LockDay = objWorkingDayType.LockAllPeriodExceptNext * 14
                    End If

                    ' Strictly greater, so a period starting exactly LockDay days after the lock
                    ' date is still open. Periods that start before the lock date are never
                    ' disabled by this branch.
                    If CDate(Me.ViewState("startday").ToString) > LockDate.AddDays(LockDay) Then
                        Grd.Enabled = False
                        btnAudit.Enabled = False
                        btnDelete.Enabled = False
                        btnSave.Enabled = False
                        btnSaveDown.Enabled = False
                        btnSubmit.Enabled = False
                        btnSubmitDown.Enabled = False
                        btnUnSubmit.Enabled = False
                        btnUnSubmitDown.Enabled = False
                        btnAddRow.Enabled = False
                    Else
                        Grd.Enabled = True
                        btnAudit.Enabled = True
                        btnDelete.Enabled = True
                        btnSave.Enabled = True
                        btnSaveDown.Enabled = True
                        btnSubmit.Enabled = True
                        btnSubmitDown.Enabled = True
                        btnUnSubmit.Enabled = True
                        btnUnSubmitDown.Enabled = True
                        btnAddRow.Enabled = True
                    End If
                End If

            End If

            ' Must run after the lock step. It hides the grid on non-working weekdays and, by
            ' reading Grd.Enabled, keeps editing off in a locked period even when the weekday is a
            ' working one.
            CheckWorkingDay()


        End If

    End Sub
    ''' <summary>
    ''' Applies the timer, attendance, lock and working-day rules for the day already shown. It does
    ''' not clear values, move labDate, slide the window or redraw the header. It uses the "next"
    ''' lock settings, not the "previous" ones.
    ''' </summary>
    Private Sub InitialValue()

        If Not Me.ViewState("startday") = Nothing Then
            Dim EmployeeID As String
            EmployeeID = ddEmployee.SelectedValue

            FillTimesheetStatusRadioList()


            ' Same timer rule as the Next handler: a matching status and today's date in the
            ' employee's zone within startday..EndDay.
            If Not objTimesheet Is Nothing Then
                If objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                    If CDate(Me.ViewState("startday")) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) And CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CDate(Me.ViewState("EndDay")) Then
                        btnStartTimer.Visible = True
                    Else
                        btnStartTimer.Visible = False
                    End If
                Else
                    btnStartTimer.Visible = False
                End If
            End If

            ClearValueEmployeeAttendance()
            DataGridEmployeeAttendance()

            ' Restores the employee captured before the attendance reload.
            ddEmployee.SelectedValue = EmployeeID

            ' Same lock test as the Next handler. For how LockAllPeriodExceptNext maps to days,
            ' see the example there.
            If objWorkingDayType.LockAllNextTimesheets = True Then
                If Not CDate(Me.ViewState("startday").ToString) = CDate(Me.ViewState("StartDateForLock").ToString) Then
                    Grd.Enabled = False
                    btnAudit.Enabled = False
                    btnDelete.Enabled = False
                    btnSave.Enabled = False
                    btnSaveDown.Enabled = False
                    btnSubmit.Enabled = False
                    btnSubmitDown.Enabled = False
                    btnUnSubmit.Enabled = False
                    btnUnSubmitDown.Enabled = False
                    btnAddRow.Enabled = False
                Else
                    Grd.Enabled = True
                    btnAudit.Enabled = True
                    btnDelete.Enabled = True
                    btnSave.Enabled = True
                    btnSaveDown.Enabled = True
                    btnSubmit.Enabled = True
                    btnSubmitDown.Enabled = True
                    btnUnSubmit.Enabled = True
                    btnUnSubmitDown.Enabled = True
                    btnAddRow.Enabled = True
                End If
            Else
                If objWorkingDayType.LockAllPeriodExceptNext <> 0 Then

                    Dim LockDate As DateTime
                    LockDate = CDate(Me.ViewState("StartDateForLock").ToString)

                    Dim LockDay As Integer
                    LockDay = objWorkingDayType.LockAllPeriodExceptNext * 7
                    If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                        LockDay = objWorkingDayType.LockAllPeriodExceptNext * 14
                    End If

                    If CDate(Me.ViewState("startday").ToString) > LockDate.AddDays(LockDay) Then
                        Grd.Enabled = False
                        btnAudit.Enabled = False
                        btnDelete.Enabled = False
                        btnSave.Enabled = False
                        btnSaveDown.Enabled = False
                        btnSubmit.Enabled = False
                        btnSubmitDown.Enabled = False
                        btnUnSubmit.Enabled = False
                        btnUnSubmitDown.Enabled = False
                        btnAddRow.Enabled = False
                    Else
                        Grd.Enabled = True
                        btnAudit.Enabled = True
                        btnDelete.Enabled = True
                        btnSave.Enabled = True
                        btnSaveDown.Enabled = True
                        btnSubmit.Enabled = True
                        btnSubmitDown.Enabled = True
                        btnUnSubmit.Enabled = True
                        btnUnSubmitDown.Enabled = True
                        btnAddRow.Enabled = True
                    End If
                End If

            End If

            ' Kept last for the same reason as in the handlers: it depends on the Grd.Enabled
            ' value set just above.
            CheckWorkingDay()

        End If

    End Sub

    ''' <summary>
    ''' Looks only at the weekday of labDate. If that weekday's flag is False, the grid is hidden,
    ''' the no-working-day label is shown and editing is disabled. If the flag is True, all three
    ''' are reversed, except that editing stays disabled while the grid itself is disabled.
    ''' </summary>
    Private Sub CheckWorkingDay()
        ' Each weekday has its own If, and exactly one of them matches a given date, so a single
        ' flag decides the outcome. The Else branches switch the grid back on after an earlier
        ' non-working day had hidden it. This method changes only Grd.Visible, never Grd.Enabled,
        ' so the lock decision made before it is kept.
        If CDate(labDate.Text).DayOfWeek = DayOfWeek.Monday Then
            If objWorkingDayType.WorkingDayMonday = False Then
                Grd.Visible = False
                lblNoWorkingDay.Visible = True
                btnAudit.Enabled = False
                btnDelete.Enabled = False
                btnSave.Enabled = False
                btnSaveDown.Enabled = False
                btnSubmit.Enabled = False
                btnSubmitDown.Enabled = False
                btnUnSubmit.Enabled = False
                btnUnSubmitDown.Enabled = False
                btnAddRow.Enabled = False
            Else
                Grd.Visible = True
                btnAudit.Enabled = True
                btnDelete.Enabled = True
                btnSave.Enabled = True
                btnSaveDown.Enabled = True
                btnSubmit.Enabled = True
                btnSubmitDown.Enabled = True
                btnUnSubmit.Enabled = True
                btnUnSubmitDown.Enabled = True
                btnAddRow.Enabled = True
                lblNoWorkingDay.Visible = False
            End If
        End If
        ' Same pattern as Monday, driven by the Tuesday flag.
        If CDate(labDate.Text).DayOfWeek = DayOfWeek.Tuesday Then
            If objWorkingDayType.WorkingDayTuesday = False Then
                Grd.Visible = False
                lblNoWorkingDay.Visible = True
                btnAudit.Enabled = False
                btnDelete.Enabled = False
                btnSave.Enabled = False
                btnSaveDown.Enabled = False
                btnSubmit.Enabled = False
                btnSubmitDown.Enabled = False
                btnUnSubmit.Enabled = False
                btnUnSubmitDown.Enabled = False
                btnAddRow.Enabled = False
            Else
                Grd.Visible = True
                btnAudit.Enabled = True
                btnDelete.Enabled = True
                btnSave.Enabled = True
                btnSaveDown.Enabled = True
                btnSubmit.Enabled = True
                btnSubmitDown.Enabled = True
                btnUnSubmit.Enabled = True
                btnUnSubmitDown.Enabled = True
                btnAddRow.Enabled = True
                lblNoWorkingDay.Visible = False
            End If
        End If
        If CDate(labDate.Text).DayOfWeek = DayOfWeek.Wednesday Then
            If objWorkingDayType.WorkingDayWednesday = False Then
                Grd.Visible = False
                lblNoWorkingDay.Visible = True
                btnAudit.Enabled = False
                btnDelete.Enabled = False
                btnSave.Enabled = False
                btnSaveDown.Enabled = False
                btnSubmit.Enabled = False
                btnSubmitDown.Enabled = False
                btnUnSubmit.Enabled = False
                btnUnSubmitDown.Enabled = False
                btnAddRow.Enabled = False
            Else
                Grd.Visible = True
                btnAudit.Enabled = True
                btnDelete.Enabled = True
                btnSave.Enabled = True
                btnSaveDown.Enabled = True
                btnSubmit.Enabled = True
                btnSubmitDown.Enabled = True
                btnUnSubmit.Enabled = True
                btnUnSubmitDown.Enabled = True
                btnAddRow.Enabled = True
                lblNoWorkingDay.Visible = False
            End If
        End If
        If CDate(labDate.Text).DayOfWeek = DayOfWeek.Thursday Then
            If objWorkingDayType.WorkingDayThursday = False Then
                Grd.Visible = False
                lblNoWorkingDay.Visible = True
                btnAudit.Enabled = False
                btnDelete.Enabled = False
                btnSave.Enabled = False
                btnSaveDown.Enabled = False
                btnSubmit.Enabled = False
                btnSubmitDown.Enabled = False
                btnUnSubmit.Enabled = False
                btnUnSubmitDown.Enabled = False
                btnAddRow.Enabled = False
            Else
                Grd.Visible = True
                btnAudit.Enabled = True
                btnDelete.Enabled = True
                btnSave.Enabled = True
                btnSaveDown.Enabled = True
                btnSubmit.Enabled = True
                btnSubmitDown.Enabled = True
                btnUnSubmit.Enabled = True
                btnUnSubmitDown.Enabled = True
                btnAddRow.Enabled = True
                lblNoWorkingDay.Visible = False
            End If
        End If
        If CDate(labDate.Text).DayOfWeek = DayOfWeek.Friday Then
            If objWorkingDayType.WorkingDayFriday = False Then
                Grd.Visible = False
                lblNoWorkingDay.Visible = True
                btnAudit.Enabled = False
                btnDelete.Enabled = False
                btnSave.Enabled = False
                btnSaveDown.Enabled = False
                btnSubmit.Enabled = False
                btnSubmitDown.Enabled = False
                btnUnSubmit.Enabled = False
                btnUnSubmitDown.Enabled = False
                btnAddRow.Enabled = False
            Else
                Grd.Visible = True
                btnAudit.Enabled = True
                btnDelete.Enabled = True
                btnSave.Enabled = True
                btnSaveDown.Enabled = True
                btnSubmit.Enabled = True
                btnSubmitDown.Enabled = True
                btnUnSubmit.Enabled = True
                btnUnSubmitDown.Enabled = True
                btnAddRow.Enabled = True
                lblNoWorkingDay.Visible = False
            End If
        End If
        If CDate(labDate.Text).DayOfWeek = DayOfWeek.Saturday Then
            If objWorkingDayType.WorkingDaySaturday = False Then
                Grd.Visible = False
                lblNoWorkingDay.Visible = True
                btnAudit.Enabled = False
                btnDelete.Enabled = False
                btnSave.Enabled = False
                btnSaveDown.Enabled = False
                btnSubmit.Enabled = False
                btnSubmitDown.Enabled = False
                btnUnSubmit.Enabled = False
                btnUnSubmitDown.Enabled = False
                btnAddRow.Enabled = False
            Else
                Grd.Visible = True
                btnAudit.Enabled = True
                btnDelete.Enabled = True
                btnSave.Enabled = True
                btnSaveDown.Enabled = True
                btnSubmit.Enabled = True
                btnSubmitDown.Enabled = True
                btnUnSubmit.Enabled = True
                btnUnSubmitDown.Enabled = True
                btnAddRow.Enabled = True
                lblNoWorkingDay.Visible = False
            End If
        End If
        ' Same pattern, driven by the Sunday flag. After this block, the final check below
        ' overrides the button states for a locked period.
        If CDate(labDate.Text).DayOfWeek = DayOfWeek.Sunday Then
            If objWorkingDayType.WorkingDaySunday = False Then
                Grd.Visible = False
                lblNoWorkingDay.Visible = True
                btnAudit.Enabled = False
                btnDelete.Enabled = False
                btnSave.Enabled = False
                btnSaveDown.Enabled = False
                btnSubmit.Enabled = False
                btnSubmitDown.Enabled = False
                btnUnSubmit.Enabled = False
                btnUnSubmitDown.Enabled = False
                btnAddRow.Enabled = False
            Else
                Grd.Visible = True
                btnAudit.Enabled = True
                btnDelete.Enabled = True
                btnSave.Enabled = True
                btnSaveDown.Enabled = True
                btnSubmit.Enabled = True
                btnSubmitDown.Enabled = True
                btnUnSubmit.Enabled = True
                btnUnSubmitDown.Enabled = True
                btnAddRow.Enabled = True
                lblNoWorkingDay.Visible = False
            End If
        End If
        ' A period closed by the lock logic keeps its grid disabled, so editing stays disabled too.
        If Not Grd.Enabled Then
            btnAudit.Enabled = False
            btnDelete.Enabled = False
            btnSave.Enabled = False
            btnSaveDown.Enabled = False
            btnSubmit.Enabled = False
            btnSubmitDown.Enabled = False
            btnUnSubmit.Enabled = False
            btnUnSubmitDown.Enabled = False
            btnAddRow.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Moves the page back one day. It mirrors the Next handler, but steps the window backwards and
    ''' applies the "previous" lock settings instead of the "next" ones. The same ViewState guard
    ''' applies.
    ''' </summary>
    Private Sub imgPrev_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPrev.Click
        ''''Prev 
        If Not Me.ViewState("startday") = Nothing Then
            ' The employee selection is captured before clearing so it can be restored after the
            ' reload.
            Dim EmployeeID As String
            EmployeeID = ddEmployee.SelectedValue

            ClearValue(True, "Previous")
            FillTimesheetStatusRadioList()

            ' Steps back one day, using the same culture-dependent round trip as the Next handler.
            labDate.Text = CDate(labDate.Text).AddDays(-1).ToShortDateString


            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "08098381-335f-4a03-b224-e7a19e1d6aa0" Then
                ' Example for seven-day windows: with a window D..D+6 and the current day D, Prev
                ' gives D-1, which is outside, so startday becomes D-7.
                If Not (CDate(labDate.Text) >= CDate(Me.ViewState("startday")) And CDate(labDate.Text) <= CDate(Me.ViewState("EndDay"))) Then
                    ''-----------------------Update startday header------------------------------- 
                    Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(-7).ToShortDateString
                    ' EndDay is again startday plus six, taken from the value just stored, which
                    ' gives D-1 in the example above.
                    Me.ViewState("EndDay") = CDate(Me.ViewState("startday")).AddDays(6).ToShortDateString
                End If
            ElseIf objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                '''''''------------- two week ------------------------------------
                If Not (CDate(labDate.Text) >= CDate(Me.ViewState("startday")) And CDate(labDate.Text) <= CDate(Me.ViewState("EndDay"))) Then
                    ''-----------------------Update startday header------------------------------- 
                    Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(-14).ToShortDateString
                    ' Two-week windows move back fourteen days. Example: from D..D+13, stepping to
                    ' D-1 gives startday D-14 and EndDay D-1.
                    Me.ViewState("EndDay") = CDate(Me.ViewState("startday")).AddDays(13).ToShortDateString
                End If
            End If

            ' Redrawn after the window update so the header matches the new period.
            SetHeader()

            ' Same timer rule as the Next handler. Without a timesheet object, the button's
            ' visibility is left untouched.
            If Not objTimesheet Is Nothing Then
                If objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                    If CDate(Me.ViewState("startday")) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) And CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CDate(Me.ViewState("EndDay")) Then
                        btnStartTimer.Visible = True
                    Else
                        btnStartTimer.Visible = False
                    End If
                Else
                    btnStartTimer.Visible = False
                End If
            End If

            ClearValueEmployeeAttendance()
            DataGridEmployeeAttendance()

            ' Puts back the employee captured at the start of the handler.
            ddEmployee.SelectedValue = EmployeeID

            ' With LockAllPreviousTimesheets set, any startday other than StartDateForLock is
            ' disabled, whether it lies before or after the lock period.
            If objWorkingDayType.LockAllPreviousTimesheets = True Then
                If Not CDate(Me.ViewState("startday").ToString) = CDate(Me.ViewState("StartDateForLock").ToString) Then
                    Grd.Enabled = False
                    btnAudit.Enabled = False
                    btnDelete.Enabled = False
                    btnSave.Enabled = False
                    btnSaveDown.Enabled = False
                    btnSubmit.Enabled = False
                    btnSubmitDown.Enabled = False
                    btnUnSubmit.Enabled = False
                    btnUnSubmitDown.Enabled = False
                    btnAddRow.Enabled = False
                Else
                    Grd.Enabled = True
                    btnAudit.Enabled = True
                    btnDelete.Enabled = True
                    btnSave.Enabled = True
                    btnSaveDown.Enabled = True
                    btnSubmit.Enabled = True
                    btnSubmitDown.Enabled = True
                    btnUnSubmit.Enabled = True
                    btnUnSubmitDown.Enabled = True
                End If
            Else
                ' Otherwise a nonzero LockAllPeriodExceptPrevious keeps that many periods before
                ' the lock period open. Zero leaves the controls unchanged.
                If objWorkingDayType.LockAllPeriodExceptPrevious <> 0 Then
                    Dim LockDate As DateTime
                    LockDate = CDate(Me.ViewState("StartDateForLock").ToString)

                    Dim LockDay As Integer
                    ' Example: a value of 1 on weekly periods gives LockDay 7. The period at
                    ' lock-7 is not less than lock-7, so it stays open, while the one at lock-14
                    ' is disabled. On the two-week type, a value of 1 gives 14 days.
                    LockDay = objWorkingDayType.LockAllPeriodExceptPrevious * 7
                    If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                        LockDay = objWorkingDayType.LockAllPeriodExceptPrevious * 14
                    End If

                    ' Strict less-than keeps the boundary period open. Periods after the lock date
                    ' are never disabled by this branch.
                    If CDate(Me.ViewState("startday").ToString) < LockDate.AddDays(-1 * LockDay) Then
                        Grd.Enabled = False
                        btnAudit.Enabled = False
                        btnDelete.Enabled = False
                        btnSave.Enabled = False
                        btnSaveDown.Enabled = False
                        btnSubmit.Enabled = False
                        btnSubmitDown.Enabled = False
                        btnUnSubmit.Enabled = False
                        btnUnSubmitDown.Enabled = False
                        btnAddRow.Enabled = False
                    Else
                        Grd.Enabled = True
                        btnAudit.Enabled = True
                        btnDelete.Enabled = True
                        btnSave.Enabled = True
                        btnSaveDown.Enabled = True
                        btnSubmit.Enabled = True
                        btnSubmitDown.Enabled = True
                        btnUnSubmit.Enabled = True
                        btnUnSubmitDown.Enabled = True
                    End If
                End If
            End If


            ' Runs last so that both the weekday rule and any lock set above decide the final grid
            ' and button states.
            CheckWorkingDay()

        End If

    End Sub

End Class
