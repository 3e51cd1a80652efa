' Loads saved timesheet detail rows and their time entries for the date in labDate back into the
' grid, and saves the timesheet header when either save button is clicked. SetValueDetail walks
' the grid in row order. It treats all rows but the last three as work rows, the next two as
' time-off rows and the final row as a totals row. The totals row depends on the TimeData list
' filled while the earlier rows are visited, so the row order matters. Both click handlers run the
' same sequence: the grid saves, then validation, then the header save through GetValuseTimesheet,
' then the detail save and DataGrid. All of these share the page-level objTimesheet,
' objTimesheetSetup and Grd.
Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the grid controls from stored records. Each row's LabTimesheetDetailId label selects
    ''' the record, and a row with an empty label is left as it is. Every entry found is also
    ''' collected as a TimeData in listTimeDetailTimes, so the last row, reached last, can show the
    ''' summed time.
    ''' </summary>
    Private Sub SetValueDetail()
        Dim listTimeDetailTimes As New ArrayList
        For i = 0 To Grd.Rows.Count - 1
            ' With 10 rows, indexes 0 to 6 are work rows, 7 and 8 are time-off rows and 9 is the
            ' totals row.
            If (i < Grd.Rows.Count - 3) Then

                If (CType(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text <> "") Then

                    Dim objTimesheetDetailNew As New TTS.TimesheetDetail
                    Dim objTimesheetDetailTimeNews As New ArrayList

                    objTimesheetDetailNew = objTimesheetDetails.GetById(CType(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text)


                    CType(Grd.Rows(i).FindControl("ddClient"), DropDownList).SelectedValue = objTimesheetDetailNew.ClientId.ToString()
                    CType(Grd.Rows(i).FindControl("ddProject"), DropDownList).SelectedValue = objTimesheetDetailNew.ProjectId.ToString()
                    CType(Grd.Rows(i).FindControl("ddTask"), DropDownList).SelectedValue = objTimesheetDetailNew.TaskId.ToString()

                    If objTimesheetSetup.ShowCostCenterinTimeSheet Then
                        CType(Grd.Rows(i).FindControl("ddCostCenter"), DropDownList).SelectedValue = objTimesheetDetailNew.CostCenterId.ToString()
                    End If

                    If objTimesheetSetup.ShowWorkTypeinTimeSheet Then
                        CType(Grd.Rows(i).FindControl("ddWorkType"), DropDownList).SelectedValue = objTimesheetDetailNew.WorkTypeId.ToString()
                    End If

                    ' Fetches this detail's times, limited to the date in labDate and to the
                    ' account of the session's employee. The session object is late bound, so a
                    ' missing session entry fails only at run time.
                    objTimesheetDetailTimeNews = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetailNew.TimesheetDetailId.ToString, 0, "", "", labDate.Text, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", "TimesheetDate", "", True, "", 0, 0)

                    For Each objTimesheetDetailTime As TimesheetDetailTime In objTimesheetDetailTimeNews
                        For day As Integer = 1 To Days
                            ' Each entry is matched to a day offset from the timesheet start date,
                            ' and Exit For stops at the first match. Entries whose date falls
                            ' outside the Days range are skipped.
                            If (objTimesheetDetailNew.Timesheet.StartDate.AddDays(day - 1) = objTimesheetDetailTime.TimesheetDate) Then
                                If objTimesheetSetup.ShowClockStartEnd Then
                                    ' The values always go into the Day1 controls, whichever day
                                    ' matched.
                                    CType(Grd.Rows(i).FindControl("txtDay1In"), TextBox).Text = objTimesheetDetailTime.TimeIn.ToString("HH:mm")
                                    CType(Grd.Rows(i).FindControl("txtDay1Out"), TextBox).Text = objTimesheetDetailTime.TimeOut.ToString("HH:mm")
                                End If
                                Dim stringDuration As String = objTimesheetDetailTime.Duration
                                ' Duration holds hours and minutes as "H.M"; a value without a dot
                                ' is read as whole hours. "7.30" gives 7 h 30 min, shown as "7:30";
                                ' "7.5" gives 7 h 5 min.
                                Dim stringResults As String() = (stringDuration & ".00").Split(".")
                                Dim timeData As New TimeData()
                                timeData.Hour = CInt(stringResults(0))
                                timeData.Min = CInt(stringResults(1))
                                ' Work rows always count toward day index 1, which is the only
                                ' total written in the last row.
                                timeData.Index = 1
                                listTimeDetailTimes.Add(timeData)
                                If objTimesheetSetup.ShowCompletedProjectinTimesheet Then
                                    CType(Grd.Rows(i).FindControl("txtDay1Per"), TextBox).Text = objTimesheetDetailTime.PersentageCompleted
                                End If
                                CType(Grd.Rows(i).FindControl("txtDescription1"), TextBox).Text = objTimesheetDetailTime.Description
                                ' A stored duration of "7" shows as "7:00", because the appended
                                ' ".00" supplies the minute part.
                                CType(Grd.Rows(i).FindControl("txtDay1Hours"), TextBox).Text = stringResults(0) + ":" + stringResults(1)
                                ' The hidden field holds "lat$lng", with "$" and the place name
                                ' added when GeoLocation is set. The map link passes only lat and
                                ' lng to MapView.aspx.
                                If (objTimesheetDetailTime.Latitude <> "" And objTimesheetDetailTime.Longitude <> "") Then
                                    CType(Grd.Rows(i).FindControl("HF1"), HiddenField).Value = objTimesheetDetailTime.Latitude + "$" + objTimesheetDetailTime.Longitude
                                    If (objTimesheetDetailTime.GeoLocation <> "") Then
                                        CType(Grd.Rows(i).FindControl("HF1"), HiddenField).Value = CType(Grd.Rows(i).FindControl("HF1"), HiddenField).Value + "$" + objTimesheetDetailTime.GeoLocation
                                    End If
                                    CType(Grd.Rows(i).FindControl("HP1"), HyperLink).Enabled = True
                                    CType(Grd.Rows(i).FindControl("HP1"), HyperLink).NavigateUrl = String.Format("javascript:window.open('MapView.aspx?cord={0}','GeoMap','width=500,height=500')", objTimesheetDetailTime.Latitude + "$" + objTimesheetDetailTime.Longitude)
                                End If
                                Exit For
                            End If
                        Next
                    Next
                End If
            ElseIf i = Grd.Rows.Count - 3 Or i = Grd.Rows.Count - 2 Then
                If (CType(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text <> "") Then
                    Dim objTimesheetDetailNew As New TTS.TimesheetDetail
                    Dim objTimesheetDetailTimeNews As New ArrayList

                    objTimesheetDetailNew = objTimesheetDetails.GetById(CType(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text)

                    CType(Grd.Rows(i).FindControl("ddClient"), DropDownList).SelectedValue = objTimesheetDetailNew.ClientId.ToString()
                    CType(Grd.Rows(i).FindControl("ddTimeOff"), DropDownList).SelectedValue = objTimesheetDetailNew.AbsenceTypeId.ToString()

                    objTimesheetDetailTimeNews = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetailNew.TimesheetDetailId.ToString, 0, "", "", labDate.Text, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session.Item("ses_objEmployee").AccountId.ToString, "", "", "", "", "TimesheetDate", "", True, "", 0, 0)

                    For Each objTimesheetDetailTime As TimesheetDetailTime In objTimesheetDetailTimeNews
                        For day As Integer = 1 To Days
                            If (objTimesheetDetailNew.Timesheet.StartDate.AddDays(day - 1) = objTimesheetDetailTime.TimesheetDate) Then
                                Dim stringDuration As String = objTimesheetDetailTime.Duration
                                Dim stringResults As String() = (stringDuration & ".00").Split(".")
                                Dim timeData As New TimeData()
                                timeData.Hour = CInt(stringResults(0))
                                timeData.Min = CInt(stringResults(1))
                                ' Time-off entries are indexed by the matched day, so only those
                                ' matching day 1 reach the total shown in the last row.
                                timeData.Index = day
                                listTimeDetailTimes.Add(timeData)
                                CType(Grd.Rows(i).FindControl("txtDescription1"), TextBox).Text = objTimesheetDetailTime.Description
                                CType(Grd.Rows(i).FindControl("txtDay1Hours"), TextBox).Text = stringResults(0) + ":" + stringResults(1)
                                Exit For
                            End If
                        Next
                    Next

                End If
            Else

                ' In the last row, hours and minutes are summed separately for each day index from
                ' 1 to 7, and indexes outside that range are ignored.
                Dim timeDataDay1 As New TimeData()
                Dim timeDataDay2 As New TimeData()
                Dim timeDataDay3 As New TimeData()
                Dim timeDataDay4 As New TimeData()
                Dim timeDataDay5 As New TimeData()
                Dim timeDataDay6 As New TimeData()
                Dim timeDataDay7 As New TimeData()

                For Each objTimeData As TimeData In listTimeDetailTimes
                    Select Case objTimeData.Index
                        Case 1
                            timeDataDay1.Hour = timeDataDay1.Hour + objTimeData.Hour
                            timeDataDay1.Min = timeDataDay1.Min + objTimeData.Min
                        Case 2
                            timeDataDay2.Hour = timeDataDay2.Hour + objTimeData.Hour
                            timeDataDay2.Min = timeDataDay2.Min + objTimeData.Min
                        Case 3
                            timeDataDay3.Hour = timeDataDay3.Hour + objTimeData.Hour
                            timeDataDay3.Min = timeDataDay3.Min + objTimeData.Min
                        Case 4
                            timeDataDay4.Hour = timeDataDay4.Hour + objTimeData.Hour
                            timeDataDay4.Min = timeDataDay4.Min + objTimeData.Min
                        Case 5
                            timeDataDay5.Hour = timeDataDay5.Hour + objTimeData.Hour
                            timeDataDay5.Min = timeDataDay5.Min + objTimeData.Min
                        Case 6
                            timeDataDay6.Hour = timeDataDay6.Hour + objTimeData.Hour
                            timeDataDay6.Min = timeDataDay6.Min + objTimeData.Min
                        Case 7
                            timeDataDay7.Hour = timeDataDay7.Hour + objTimeData.Hour
                            timeDataDay7.Min = timeDataDay7.Min + objTimeData.Min
                    End Select

                Next

                ' Only day 1 is written. Minutes over 59 are carried into hours: 8 h and 75 min
                ' gives 8 + 1 = 9 hours and 75 − 60 = 15 minutes, shown as "9:15". Minutes below
                ' 10 are written without a leading zero, for example "9:5".
                For nDay = 1 To 1
                    Select Case nDay
                        Case 1
                            CType(Grd.Rows(i).FindControl("txtDay" & nDay & "Hours"), TextBox).Text = timeDataDay1.Hour + Math.Truncate(timeDataDay1.Min / 60) & ":" & IIf(timeDataDay1.Min > 59, timeDataDay1.Min - (60 * Math.Truncate(timeDataDay1.Min / 60)), timeDataDay1.Min)
                        Case 2
                            CType(Grd.Rows(i).FindControl("txtDay" & nDay & "Hours"), TextBox).Text = timeDataDay2.Hour + Math.Truncate(timeDataDay2.Min / 60) & ":" & IIf(timeDataDay2.Min > 59, timeDataDay2.Min - (60 * Math.Truncate(timeDataDay2.Min / 60)), timeDataDay2.Min)
                        Case 3
                            CType(Grd.Rows(i).FindControl("txtDay" & nDay & "Hours"), TextBox).Text = timeDataDay3.Hour + Math.Truncate(timeDataDay3.Min / 60) & ":" & IIf(timeDataDay3.Min > 59, timeDataDay3.Min - (60 * Math.Truncate(timeDataDay3.Min / 60)), timeDataDay3.Min)
                        Case 4
                            CType(Grd.Rows(i).FindControl("txtDay" & nDay & "Hours"), TextBox).Text = timeDataDay4.Hour + Math.Truncate(timeDataDay4.Min / 60) & ":" & IIf(timeDataDay4.Min > 59, timeDataDay4.Min - (60 * Math.Truncate(timeDataDay4.Min / 60)), timeDataDay4.Min)
                        Case 5
                            CType(Grd.Rows(i).FindControl("txtDay" & nDay & "Hours"), TextBox).Text = timeDataDay5.Hour + Math.Truncate(timeDataDay5.Min / 60) & ":" & IIf(timeDataDay5.Min > 59, timeDataDay5.Min - (60 * Math.Truncate(timeDataDay5.Min / 60)), timeDataDay5.Min)
                        Case 6
                            CType(Grd.Rows(i).FindControl("txtDay" & nDay & "Hours"), TextBox).Text = timeDataDay6.Hour + Math.Truncate(timeDataDay6.Min / 60) & ":" & IIf(timeDataDay6.Min > 59, timeDataDay6.Min - (60 * Math.Truncate(timeDataDay6.Min / 60)), timeDataDay6.Min)
                        Case 7
                            CType(Grd.Rows(i).FindControl("txtDay" & nDay & "Hours"), TextBox).Text = timeDataDay7.Hour + Math.Truncate(timeDataDay7.Min / 60) & ":" & IIf(timeDataDay7.Min > 59, timeDataDay7.Min - (60 * Math.Truncate(timeDataDay7.Min / 60)), timeDataDay7.Min)
                    End Select
                Next

            End If

        Next
    End Sub




    ''' <summary>
    ''' Both SaveGridValues and SaveGridValuesUsingWorkingDayType always run, because VB's And does
    ''' not short-circuit. The header and the details are saved only when both return True and
    ''' SaveGridValidation passes.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If Page.IsValid Then
            Dim res As Boolean = SaveGridValues()
            res = res And SaveGridValuesUsingWorkingDayType()
            If res Then

                If SaveGridValidation() = True Then
                    GetValuseTimesheet()
                    SaveValuesTimesheetDetail()
                    DataGrid()
                    ' With the geo map enabled, the browser calls AssigningGeoCoordinates once the
                    ' returned page loads.
                    If objTimesheetSetup.UseGeoMap Then

                        ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
                    End If
                End If
            End If
            ' Runs on every valid postback, even when a save step failed or was skipped.
            UpdateDescription()

        End If

    End Sub

    ''' <summary>
    ''' Runs the same steps as btnSave_Click, so a change to one handler should be made to the other
    ''' too.
    ''' </summary>
    Private Sub btnSaveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveDown.Click


        If Page.IsValid Then
            Dim res As Boolean = SaveGridValues()
            res = res And SaveGridValuesUsingWorkingDayType()
            If res Then
                If SaveGridValidation() = True Then
                    GetValuseTimesheet()
                    SaveValuesTimesheetDetail()
                    DataGrid()
                    If objTimesheetSetup.UseGeoMap Then

                        ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
                    End If
                End If
            End If
            UpdateDescription()
        End If


    End Sub

    ''' <summary>
    ''' Builds the timesheet header from page state and saves it. An id in ViewState means an
    ''' existing timesheet: its status changes only when the dropdown differs, and the modifier
    ''' fields are set. Without an id, the initial status, creator and creation time are set
    ''' instead. All times are converted to the session employee's time zone.
    ''' </summary>
    Private Sub GetValuseTimesheet(Optional ByVal bEdit As Boolean = False)
        If Not ViewState("TimesheetId") Is Nothing Then
            objTimesheet.TimesheetId = New Guid(ViewState("TimesheetId").ToString)
            If (objTimesheet.StatusId <> New Guid(ddTimesheetStatus.SelectedItem.Value)) Then
                ' SetStatusGUID replaces objTimesheet with its result, so the modification fields
                ' below must be set after this call.
                objTimesheet = objTimesheets.SetStatusGUID(ViewState("TimesheetId").ToString, ddTimesheetStatus.SelectedItem.Value)
            End If

            objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheet.ModifyById = New Guid(Session.Item("ses_objEmployee").EmployeeId.ToString)
        Else

            objTimesheet.StatusId = New Guid(ddTimesheetStatus.SelectedItem.Value)
            objTimesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))

            objTimesheet.CreatedById = New Guid(Session.Item("ses_objEmployee").EmployeeId.ToString)
            objTimesheet.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session.Item("ses_objEmployee").Timezone.TimeZoneValue))
        End If

        objTimesheet.AccountId = New Guid(Session.Item("ses_objEmployee").AccountId.ToString)
        objTimesheet.EmployeeId = DropDownValue(ddEmployee)

        ' An empty entry date is stored as 1/1/1900, the same date the detail time queries pass
        ' for their date arguments.
        objTimesheet.TimeEntryDate = IIf(txtTimeEntryDate.Text = "", #1/1/1900#, txtTimeEntryDate.Text)
        ' The start and end dates are read from ViewState, so they must be stored there before a
        ' save.
        objTimesheet.StartDate = ViewState("startday")
        objTimesheet.EndDate = ViewState("EndDay")
        objTimesheet.TimesheetPeriodTypeId = New Guid("08098381-335f-4a03-b224-e7a19e1d6aa0")
        Try
            ' The returned object replaces objTimesheet, so the steps after it work with the saved
            ' record.
            objTimesheet = objTimesheets.Save(objTimesheet, True, True)

        Catch ex As TSException
            ' A TSException is kept in the session for ErrorPage.aspx, and the user is redirected
            ' there.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

            Exit Sub

        End Try
    End Sub

End Class
