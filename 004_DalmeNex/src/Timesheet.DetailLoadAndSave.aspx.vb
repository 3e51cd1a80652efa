' Fills an hours grid from stored timesheet detail records and builds a per-day totals row, and
' handles the two save buttons. SetValueDetail walks the grid rows in order. Work rows and the two
' rows before the last load their stored times into day columns. Each loaded duration is also
' collected, so the last row can add them up per day. Both save handlers run the same chain of
' Boolean-returning checks, where each check only runs if the one before returned True, then save,
' rebind and refresh descriptions.
Imports System.Threading
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Timesheet
    Inherits System.Web.UI.Page

#Region "Define"

#End Region

#Region "Set Value To Control"
    ''' <summary>
    ''' The grid layout is fixed by position. Rows before Count-3 are work rows with client,
    ''' project, task and optional columns. Rows Count-3 and Count-2 are time-off rows. The final
    ''' row (Count-1) receives totals. With 8 rows, rows 0–4 are work, 5–6 are time-off and 7 is
    ''' totals.
    ''' </summary>
    Private Sub SetValueDetail()
        ' Shared across all rows of one call, so the totals row sees every duration loaded above
        ' it; it is rebuilt from empty on each call.
        Dim arrDayEntries As New ArrayList
        For i As Integer = 0 To Grd.Rows.Count - 1
            If i < Grd.Rows.Count - 3 Then
                ' Rows with an empty detail id label are left untouched, so blank entry rows keep
                ' whatever the controls already hold.
                If DirectCast(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text <> "" Then
                    Dim objTimesheetDetail As New TTS.TimesheetDetail
                    Dim listTimesheetDetails As New ArrayList
                    ' The label text is the stored detail's id; the record supplies the selections
                    ' and, through its Timesheet, the start date that day columns are measured
                    ' from.
                    objTimesheetDetail = objTimesheetDetails.GetById(DirectCast(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text)

                    ' Setting SelectedValue needs the dropdown to already hold that value; for a
                    ' standard DropDownList a missing value throws, so the lists must be bound
                    ' before this runs.
                    DirectCast(Grd.Rows(i).FindControl("ddClient"), DropDownList).SelectedValue = objTimesheetDetail.ClientId.ToString
                    DirectCast(Grd.Rows(i).FindControl("ddProject"), DropDownList).SelectedValue = objTimesheetDetail.ProjectId.ToString
                    DirectCast(Grd.Rows(i).FindControl("ddTask"), DropDownList).SelectedValue = objTimesheetDetail.TaskId.ToString
                    ' Cost center and work type are only written when the setup shows those
                    ' columns, matching rows where those dropdowns are in use.
                    If objTimesheetSetup.ShowCostCenterinTimeSheet = True Then
                        DirectCast(Grd.Rows(i).FindControl("ddCostCenter"), DropDownList).SelectedValue = objTimesheetDetail.CostCenterId.ToString
                    End If
                    If objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then
                        DirectCast(Grd.Rows(i).FindControl("ddWorkType"), DropDownList).SelectedValue = objTimesheetDetail.WorkTypeId.ToString
                    End If
                    ' Loads the stored time entries for this detail, passing its id and the
                    ' AccountId of the employee object held in session; every entry returned is
                    ' matched against a day column below.
                    listTimesheetDetails = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "TimesheetDate", "", True, "", 0, 0)
                    For Each listitem As TTS.TimesheetDetailTime In listTimesheetDetails
                        For j As Integer = 1 To days
                            ' Day column j covers StartDate plus j-1 days. With a Monday start, an
                            ' entry dated Wednesday matches j = 3. Entries whose date falls
                            ' outside columns 1 to days match nothing and are skipped.
                            If objTimesheetDetail.Timesheet.StartDate.AddDays(j - 1) = listitem.TimesheetDate Then
                                Dim duration As String
                                Dim arrDurationParts As String()
                                ' Clock in/out boxes are only filled when the setup shows start
                                ' and end times; they use 24-hour "HH:mm" text.
                                If objTimesheetSetup.ShowClockStartEnd Then
                                    DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "In"), TextBox).Text = listitem.TimeIn.ToString("HH:mm")
                                    DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Out"), TextBox).Text = listitem.TimeOut.ToString("HH:mm")
                                End If

                                ' Duration is handled as text here; the appended ".00" guarantees
                                ' the split has at least two parts, so index 1 always exists. For
                                ' "8" the parts are "8","00".
                                duration = listitem.Duration
                                ' Duration is read as hours before the dot and minutes after it,
                                ' not as a decimal fraction, so "7.30" shows as 7:30. A value
                                ' without a dot is read as whole hours.
                                arrDurationParts = (duration & ".00").Split(".")
                                ' Only the first two split parts are used. "7.30" becomes
                                ' "7.30.00", and its third part "00" is ignored. The column index
                                ' j lets the totals row sort each entry into its day.
                                Dim timeEntry As New TimeData
                                timeEntry.Hour = arrDurationParts(0)
                                timeEntry.Min = arrDurationParts(1)
                                timeEntry.Index = j
                                arrDayEntries.Add(timeEntry)

                                If objTimesheetSetup.ShowTaskPercentageInTimesheet = True Then
                                    ' Percentage completed is only shown when the setup enables
                                    ' task percentages.
                                    DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Per"), TextBox).Text = listitem.PersentageCompleted
                                End If
                                'Description
                                DirectCast(Grd.Rows(i).FindControl("txtDescription" & j), TextBox).Text = listitem.Description

                                ' The hours box shows the two parts exactly as stored, joined by a
                                ' colon, without re-formatting the minutes.
                                DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = arrDurationParts(0) & ":" & arrDurationParts(1)
                                ' Both coordinates must be non-empty. Because this is And rather
                                ' than AndAlso, both comparisons are evaluated.
                                If Not listitem.Latitude = "" And Not listitem.Longitude = "" Then
                                    ' The hidden field packs values with "$" as separator:
                                    ' latitude$longitude, plus a third "$geolocation" part when a
                                    ' place text exists.
                                    DirectCast(Grd.Rows(i).FindControl("HF" & j), HiddenField).Value = listitem.Latitude & "$" & listitem.Longitude
                                    If listitem.GeoLocation <> "" Then
                                        DirectCast(Grd.Rows(i).FindControl("HF" & j), HiddenField).Value += "$" & listitem.GeoLocation
                                    End If
                                    DirectCast(Grd.Rows(i).FindControl("HP" & j), HyperLink).Enabled = True
                                    ' The coordinates are percent-escaped and then each "%" is
                                    ' escaped again as "%25". A javascript: URL is percent-decoded
                                    ' once before running, so the MapView query still receives the
                                    ' coordinates in escaped form.
                                    DirectCast(Grd.Rows(i).FindControl("HP" & j), HyperLink).NavigateUrl = String.Format("javascript:window.open('MapView.aspx?cord={0}','GeoMap','width=500,height=500')", Uri.EscapeDataString(listitem.Latitude & "$" & listitem.Longitude).Replace("%", "%25"))
                                End If
                                ' Stops scanning columns once the entry's date is matched; each
                                ' entry lands in at most one column.
                                Exit For
                            End If
                        Next
                    Next

                End If
            ElseIf i = Grd.Rows.Count - 3 Or i = Grd.Rows.Count - 2 Then
                ' Time-off rows load only client, absence type, description and hours; they have
                ' no clock times, percentage or map link.
                If DirectCast(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text <> "" Then
                    Dim objTimesheetDetail As New TTS.TimesheetDetail
                    Dim listTimesheetDetails As New ArrayList
                    objTimesheetDetail = objTimesheetDetails.GetById(DirectCast(Grd.Rows(i).FindControl("LabTimesheetDetailId"), Label).Text)

                    DirectCast(Grd.Rows(i).FindControl("ddClient"), DropDownList).SelectedValue = objTimesheetDetail.ClientId.ToString
                    ' The time-off dropdown takes the record's AbsenceTypeId, so its list must
                    ' contain that id.
                    DirectCast(Grd.Rows(i).FindControl("ddTimeOff"), DropDownList).SelectedValue = objTimesheetDetail.AbsenceTypeId.ToString
                    listTimesheetDetails = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0, "", "", Nothing, "", Nothing, Nothing, "", Nothing, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "TimesheetDate", "", True, "", 0, 0)

                    For Each listitem As TTS.TimesheetDetailTime In listTimesheetDetails
                        For j As Integer = 1 To days

                            If objTimesheetDetail.Timesheet.StartDate.AddDays(j - 1) = listitem.TimesheetDate Then
                                Dim duration As String
                                Dim arrDurationParts As String()

                                duration = listitem.Duration
                                ' Same hours.minutes split as work rows. Time-off durations are
                                ' added to arrDayEntries too, so day totals include absence time.
                                arrDurationParts = (duration & ".00").Split(".")
                                Dim timeEntry As New TimeData
                                timeEntry.Hour = arrDurationParts(0)
                                timeEntry.Min = arrDurationParts(1)
                                timeEntry.Index = j
                                arrDayEntries.Add(timeEntry)

                                'Description
                                DirectCast(Grd.Rows(i).FindControl("txtDescription" & j), TextBox).Text = listitem.Description

                                DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = arrDurationParts(0) & ":" & arrDurationParts(1)
                                Exit For
                            End If
                        Next
                    Next

                End If
            Else
                ' Reached only for the last row. One accumulator per possible day column; starting
                ' Hour and Min come from a fresh TimeData.
                Dim _day1Total As New TimeData
                Dim _day2Total As New TimeData
                Dim _day3Total As New TimeData
                Dim _day4Total As New TimeData
                Dim _day5Total As New TimeData
                Dim _day6Total As New TimeData
                Dim _day7Total As New TimeData

                Dim _day8Total As New TimeData
                Dim _day9Total As New TimeData

                Dim _day10Total As New TimeData
                Dim _day11Total As New TimeData
                Dim _day12Total As New TimeData
                Dim _day13Total As New TimeData
                Dim _day14Total As New TimeData

                ' Totals come from arrDayEntries, which only rows above this one have filled. The
                ' totals row must therefore stay last in the grid, or some entries are missed.
                For Each item As TimeData In arrDayEntries
                    ' Only indexes 1 to 14 are summed; any entry with a higher column index is not
                    ' counted in a total.
                    Select Case item.Index
                        Case 1
                            _day1Total.Hour += item.Hour
                            _day1Total.Min += item.Min
                        Case 2
                            _day2Total.Hour += item.Hour
                            _day2Total.Min += item.Min
                        Case 3
                            _day3Total.Hour += item.Hour
                            _day3Total.Min += item.Min
                        Case 4
                            _day4Total.Hour += item.Hour
                            _day4Total.Min += item.Min
                        Case 5
                            _day5Total.Hour += item.Hour
                            _day5Total.Min += item.Min
                        Case 6
                            _day6Total.Hour += item.Hour
                            _day6Total.Min += item.Min
                        Case 7
                            _day7Total.Hour += item.Hour
                            _day7Total.Min += item.Min
                        Case 8
                            _day8Total.Hour += item.Hour
                            _day8Total.Min += item.Min
                        Case 9
                            _day9Total.Hour += item.Hour
                            _day9Total.Min += item.Min
                        Case 10
                            _day10Total.Hour += item.Hour
                            _day10Total.Min += item.Min
                        Case 11
                            _day11Total.Hour += item.Hour
                            _day11Total.Min += item.Min
                        Case 12
                            _day12Total.Hour += item.Hour
                            _day12Total.Min += item.Min
                        Case 13
                            _day13Total.Hour += item.Hour
                            _day13Total.Min += item.Min
                        Case 14
                            _day14Total.Hour += item.Hour
                            _day14Total.Min += item.Min
                    End Select
                Next
                ' Each day's total carries whole hours out of the minutes. For 7:30 + 8:45, Hour =
                ' 15 and Min = 75. The text is 15 + Truncate(75/60) = 16, then 75 − 60 = 15,
                ' giving "16:15".
                For j As Integer = 1 To days
                    Select Case j
                        Case 1
                            ' IIf evaluates both branches, and the subtraction form equals Min mod
                            ' 60. Sums of 59 or less are shown unchanged, so 40 minutes stays 40.
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day1Total.Hour + Math.Truncate(_day1Total.Min / 60) & ":" & IIf(_day1Total.Min > 59, _day1Total.Min - (60 * Math.Truncate(_day1Total.Min / 60)), _day1Total.Min)
                        Case 2
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day2Total.Hour + Math.Truncate(_day2Total.Min / 60) & ":" & IIf(_day2Total.Min > 59, _day2Total.Min - (60 * Math.Truncate(_day2Total.Min / 60)), _day2Total.Min)

                        Case 3
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day3Total.Hour + Math.Truncate(_day3Total.Min / 60) & ":" & IIf(_day3Total.Min > 59, _day3Total.Min - (60 * Math.Truncate(_day3Total.Min / 60)), _day3Total.Min)

                        Case 4
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day4Total.Hour + Math.Truncate(_day4Total.Min / 60) & ":" & IIf(_day4Total.Min > 59, _day4Total.Min - (60 * Math.Truncate(_day4Total.Min / 60)), _day4Total.Min)

                        Case 5
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day5Total.Hour + Math.Truncate(_day5Total.Min / 60) & ":" & IIf(_day5Total.Min > 59, _day5Total.Min - (60 * Math.Truncate(_day5Total.Min / 60)), _day5Total.Min)

                        Case 6
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day6Total.Hour + Math.Truncate(_day6Total.Min / 60) & ":" & IIf(_day6Total.Min > 59, _day6Total.Min - (60 * Math.Truncate(_day6Total.Min / 60)), _day6Total.Min)

                        Case 7
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day7Total.Hour + Math.Truncate(_day7Total.Min / 60) & ":" & IIf(_day7Total.Min > 59, _day7Total.Min - (60 * Math.Truncate(_day7Total.Min / 60)), _day7Total.Min)

                        Case 8
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day8Total.Hour + Math.Truncate(_day8Total.Min / 60) & ":" & IIf(_day8Total.Min > 59, _day8Total.Min - (60 * Math.Truncate(_day8Total.Min / 60)), _day8Total.Min)
                        Case 9
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day9Total.Hour + Math.Truncate(_day9Total.Min / 60) & ":" & IIf(_day9Total.Min > 59, _day9Total.Min - (60 * Math.Truncate(_day9Total.Min / 60)), _day9Total.Min)
                        Case 10
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day10Total.Hour + Math.Truncate(_day10Total.Min / 60) & ":" & IIf(_day10Total.Min > 59, _day10Total.Min - (60 * Math.Truncate(_day10Total.Min / 60)), _day10Total.Min)

                        Case 11
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day11Total.Hour + Math.Truncate(_day11Total.Min / 60) & ":" & IIf(_day11Total.Min > 59, _day11Total.Min - (60 * Math.Truncate(_day11Total.Min / 60)), _day11Total.Min)

                        Case 12
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day12Total.Hour + Math.Truncate(_day12Total.Min / 60) & ":" & IIf(_day12Total.Min > 59, _day12Total.Min - (60 * Math.Truncate(_day12Total.Min / 60)), _day12Total.Min)

                        Case 13
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day13Total.Hour + Math.Truncate(_day13Total.Min / 60) & ":" & IIf(_day13Total.Min > 59, _day13Total.Min - (60 * Math.Truncate(_day13Total.Min / 60)), _day13Total.Min)

                        Case 14
                            DirectCast(Grd.Rows(i).FindControl("txtDay" & j & "Hours"), TextBox).Text = _day14Total.Hour + Math.Truncate(_day14Total.Min / 60) & ":" & IIf(_day14Total.Min > 59, _day14Total.Min - (60 * Math.Truncate(_day14Total.Min / 60)), _day14Total.Min)

                    End Select
                Next
            End If
        Next

    End Sub

#End Region

#Region "Button Click | Save"
    ''' <summary>
    ''' Runs three gates in order: SaveGridValues, then SaveGridValuesUsingWorkingDayType only if
    ''' the first returned True, then SaveGridValidation. Saving happens only when all three return
    ''' True.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim validation As Boolean = SaveGridValues()
        If validation = True Then
            validation = SaveGridValuesUsingWorkingDayType()
        End If
        If validation = True Then
            Dim doValidate As Boolean = SaveGridValidation()

            If doValidate = True Then
                ' After validation passes, GetValuseTimesheet(False), SaveValuesTimesheetDetail
                ' and DataGrid run in this order. The grid is rebound after saving so it reflects
                ' the stored values.
                GetValuseTimesheet(False)
                SaveValuesTimesheetDetail()
                DataGrid()

                ' When geo-mapping is on, the client function AssigningGeoCoordinates is
                ' registered to run once the page reloads in the browser, after the rebind.
                If objTimesheetSetup.UseGeoMap = True Then
                    ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
                End If
            End If
        End If
        ' Runs whether or not validation passed, so descriptions are refreshed even when nothing
        ' was saved.
        UpdateDescription()
    End Sub

    ''' <summary>
    ''' Same sequence as btnSave_Click for the second save button; the two handlers must be kept
    ''' identical for both buttons to behave the same.
    ''' </summary>
    Private Sub btnSaveDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveDown.Click
        Dim validation As Boolean = SaveGridValues()
        If validation = True Then
            validation = SaveGridValuesUsingWorkingDayType()
        End If
        If validation = True Then
            Dim doValidate As Boolean = SaveGridValidation()


            If doValidate = True Then
                ' Same save order as the other handler: read timesheet values, save details, then
                ' rebind the grid.
                GetValuseTimesheet(False)
                SaveValuesTimesheetDetail()
                DataGrid()


                If objTimesheetSetup.UseGeoMap = True Then
                    ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
                End If
            End If
        End If
        ' Like the other button, this runs on every click regardless of whether the save
        ' succeeded.
        UpdateDescription()
    End Sub

#End Region

End Class
