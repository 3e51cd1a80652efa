' Handles the timesheet grid's per-day entry and the page's employee, client, project and delete
' events. SaveTimesheetDetailTime walks one grid row's day columns and inserts, updates or
' re-statuses one time record per day. It returns the decimal hours it saw for that row. The
' client and project handlers cascade: choosing a client refills that row's projects and then its
' tasks, and choosing a project refills tasks and syncs the client. Several methods share
' ViewState keys ("TimesheetId", "startday", "EndDay") and the page-level objTimesheetSetup,
' objTimesheet and objTimesheetDetailTimes objects.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Timesheet
    Inherits System.Web.UI.Page

    'Days

    Private Function SaveTimesheetDetailTime(ByVal nRow As Integer, _
            ByVal objTimesheetDetail As TTS.TimesheetDetail) As Decimal

        ' The return value accumulates TimeHours of every non-empty day cell in the row, so it
        ' stays 0 for the grid's last row and for rows whose cells are all "__:__".
        SaveTimesheetDetailTime = 0
        ' Day index, 1-based, and separate from the grid column: column 4 is day 1. With a
        ' columnLimit of 11 the loop covers columns 4 to 10, which is days 1 to 7. Day n's date is
        ' StartDate plus n-1 days.
        Dim iCountDays As Integer = 1

        'Repeat for each Day
        If nRow < Grd.Rows.Count - 3 Then
            ' Rows above the last three are ordinary work rows with clock, geo and percentage
            ' fields. The rows at Count-3 and Count-2 take the time-off branch further down. The
            ' row at Count-1 is skipped.
            For nColumn As Integer = 4 To columnLimit - 1

                'Set when the entered in/out times equal the stored ones.
                Dim bTimesUnchanged As Boolean = False

                ' "__:__" is the empty masked-input value. Any other text means the day has hours
                ' to save.
                If CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Hours"), TextBox).Text _
                            <> "__:__" Then

                    Dim arrObj As New Collections.ArrayList
                    Dim objTimesheetDetailTime As New TTS.TimesheetDetailTime

                    ' Looks up any stored time for this detail, this day's date and the signed-in
                    ' employee's account. Only the first match is reused below.
                    arrObj = objTimesheetDetailTimes.GetTimesheetDetailTimes( _
                        True, "", _
                        objTimesheetDetail.TimesheetDetailId.ToString, _
                        0, "", "", _
                        objTimesheetDetail.Timesheet.StartDate.AddDays(iCountDays - 1), "", _
                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                        Session("ses_objEmployee").AccountId.ToString, _
                        "", "", "", "", "", "", True, "", 0, 0)

                    ' A found record keeps its own creation fields and takes the detail's
                    ' modification stamp. A new record takes the detail's creation stamp instead.
                    If arrObj.Count > 0 Then
                        'exists
                        objTimesheetDetailTime = arrObj(0)

                        'Preserving modification here if necessary.
                        objTimesheetDetailTime.ModificationDate = objTimesheetDetail.ModificationDate
                        objTimesheetDetailTime.ModifyById = objTimesheetDetail.ModifyById
                    Else
                        objTimesheetDetailTime.CreatedById = objTimesheetDetail.CreatedById
                        objTimesheetDetailTime.CreationDate = objTimesheetDetail.CreationDate
                    End If

                    'Bulk Day record
                    objTimesheetDetailTime.AccountId = objTimesheetDetail.AccountId
                    objTimesheetDetailTime.Description = CType(Grd.Rows(nRow).FindControl("txtDescription" & iCountDays), TextBox).Text
                    objTimesheetDetailTime.StatusChangeDate = objTimesheetDetail.StatusChangeDate
                    objTimesheetDetailTime.StatusId = objTimesheetDetail.StatusId

                    ' Clock times are read only when the setup shows start/end fields. Otherwise
                    ' TimeIn and TimeOut keep whatever the fetched record held.
                    If objTimesheetSetup.ShowClockStartEnd = True Then
                        Dim strStartTime As String = CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "In"), TextBox).Text
                        Dim strEndTime As String = CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Out"), TextBox).Text
                        If strStartTime <> "__:__" And strStartTime.Length > 0 And strEndTime <> "__:__" And strEndTime.Length > 0 Then
                            ' bTimesUnchanged is set only when both entered times match the stored
                            ' TimeIn and TimeOut. In that case the Save below is skipped, but the
                            ' day's hours are still added to the returned total.
                            If objTimesheetDetailTime.TimeIn = (#1/1/1900# & " " & strStartTime) And objTimesheetDetailTime.TimeOut = (#1/1/1900# & " " & strEndTime) Then
                                bTimesUnchanged = True
                            End If
                        End If
                        If strStartTime <> "__:__" And strStartTime.Length > 0 Then
                            ' Each time is stored as the fixed base date joined with the typed
                            ' time, so only the time of day matters. The same form is used in the
                            ' unchanged-check above.
                            objTimesheetDetailTime.TimeIn = #1/1/1900# & " " & strStartTime
                        End If
                        If strEndTime <> "__:__" And strEndTime.Length > 0 Then
                            objTimesheetDetailTime.TimeOut = #1/1/1900# & " " & strEndTime
                        End If
                    End If

                    ' Duration keeps the typed value with ":" swapped for ".", so "07:30" is
                    ' stored as 7.30. TimeHours passes that same text through
                    ' TTS.Utilities.ConvertHoursIntoDecimal.
                    objTimesheetDetailTime.Duration = CType(CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Hours"), TextBox).Text.Replace(":", "."), Decimal)
                    objTimesheetDetailTime.TimeHours = TTS.Utilities.ConvertHoursIntoDecimal(CType(CType(CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Hours"), TextBox).Text.Replace(":", "."), Decimal), String))
                    objTimesheetDetailTime.TimesheetDate = objTimesheetDetail.Timesheet.StartDate.AddDays(iCountDays - 1)
                    objTimesheetDetailTime.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId


                    ' The hidden field holds "latitude$longitude$location". Parts 0, 1 and 2 go to
                    ' the three geo properties, and an empty field leaves them untouched.
                    If CType(Grd.Rows(nRow).FindControl("HF" & iCountDays), HiddenField).Value <> "" Then
                        objTimesheetDetailTime.Latitude = CType(Grd.Rows(nRow).FindControl("HF" & iCountDays), HiddenField).Value.Split("$"c)(0)
                        objTimesheetDetailTime.Longitude = CType(Grd.Rows(nRow).FindControl("HF" & iCountDays), HiddenField).Value.Split("$"c)(1)
                        objTimesheetDetailTime.GeoLocation = CType(Grd.Rows(nRow).FindControl("HF" & iCountDays), HiddenField).Value.Split("$"c)(2)
                    End If

                    If objTimesheetSetup.ShowTaskPercentageInTimesheet = True Then
                        ' An empty percentage box is saved as 0.
                        objTimesheetDetailTime.PersentageCompleted = IIf(CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Per"), TextBox).Text.Length > 0, _
                                CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Per"), TextBox).Text, 0)
                    End If

                    ' Hours count toward the total even when the Save below is skipped, so the row
                    ' total matches what the grid shows.
                    SaveTimesheetDetailTime += objTimesheetDetailTime.TimeHours

                    'Try to update/insert on detail and time record
                    Try
                        If bTimesUnchanged = False Then
                            objTimesheetDetailTimes.Save(objTimesheetDetailTime, False, True)
                        End If
                    Catch ex As Exception
                        ' On a failed save the exception is handed to the error page through the
                        ' session and the request is redirected there.
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                Else
                    'Update existing records to status not set to be deleted
                    Dim arrObj As New Collections.ArrayList
                    Dim objTimesheetDetailTime As New TTS.TimesheetDetailTime

                    ' An emptied day cell does not remove its stored records. Each record found
                    ' for that day is re-saved with a fixed status id and a True first Save
                    ' argument.
                    arrObj = objTimesheetDetailTimes.GetTimesheetDetailTimes( _
                        True, "", _
                        objTimesheetDetail.TimesheetDetailId.ToString, _
                        0, "", "", _
                        objTimesheetDetail.Timesheet.StartDate.AddDays(iCountDays - 1), "", _
                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                        Session("ses_objEmployee").AccountId.ToString, _
                        "", "", "", "", "", "", True, "", 0, 0)
                    For Each objTimesheetDetailTime In arrObj
                        objTimesheetDetailTime.StatusId = System.Guid.Parse("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                        objTimesheetDetailTimes.Save(objTimesheetDetailTime, True, True)
                    Next
                End If

                iCountDays += 1
            Next
        ElseIf nRow = Grd.Rows.Count - 3 Or nRow = Grd.Rows.Count - 2 Then
            ' The two time-off rows repeat the day loop with no clock, geo or percentage handling.
            ' Each saved day is also passed to SaveTimeOffType.
            For nColumn As Integer = 4 To columnLimit - 1

                If CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Hours"), TextBox).Text _
                            <> "__:__" Then

                    Dim arrObj As New Collections.ArrayList
                    Dim objTimesheetDetailTime As New TTS.TimesheetDetailTime

                    arrObj = objTimesheetDetailTimes.GetTimesheetDetailTimes( _
                        True, "", _
                        objTimesheetDetail.TimesheetDetailId.ToString, _
                        0, "", "", _
                        objTimesheetDetail.Timesheet.StartDate.AddDays(iCountDays - 1), "", _
                        #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                        Session("ses_objEmployee").AccountId.ToString, _
                        "", "", "", "", "", "", True, "", 0, 0)

                    If arrObj.Count > 0 Then
                        'exists
                        objTimesheetDetailTime = arrObj(0)

                        'Preserving modification here if necessary.
                        objTimesheetDetailTime.ModificationDate = objTimesheetDetail.ModificationDate
                        objTimesheetDetailTime.ModifyById = objTimesheetDetail.ModifyById

                    Else
                        objTimesheetDetailTime.CreatedById = objTimesheetDetail.CreatedById
                        objTimesheetDetailTime.CreationDate = objTimesheetDetail.CreationDate
                    End If

                    'Bulk Day record
                    objTimesheetDetailTime.AccountId = objTimesheetDetail.AccountId
                    objTimesheetDetailTime.StatusChangeDate = objTimesheetDetail.StatusChangeDate
                    objTimesheetDetailTime.StatusId = objTimesheetDetail.StatusId

                    objTimesheetDetailTime.TimeHours = TTS.Utilities.ConvertHoursIntoDecimal(CType(CType(CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Hours"), TextBox).Text.Replace(":", "."), Decimal), String))
                    ' Here Duration is assigned the dot-separated text directly, without the
                    ' explicit Decimal conversion used for work rows.
                    objTimesheetDetailTime.Duration = CType(Grd.Rows(nRow).FindControl("txtDay" & iCountDays & "Hours"), TextBox).Text.Replace(":", ".")
                    objTimesheetDetailTime.TimesheetDate = objTimesheetDetail.Timesheet.StartDate.AddDays(iCountDays - 1)

                    objTimesheetDetailTime.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId

                    'Adds description here if required
                    objTimesheetDetailTime.Description = CType(Grd.Rows(nRow).FindControl("txtDescription" & iCountDays), TextBox).Text

                    SaveTimesheetDetailTime += objTimesheetDetailTime.TimeHours

                    'Try to update/insert on detail and time record
                    Try
                        objTimesheetDetailTimes.Save(objTimesheetDetailTime, False, True)
                        ' Runs only after the detail-time Save succeeds. It passes the row's
                        ' time-off type together with the saved duration, date and description.
                        SaveTimeOffType(CType(Grd.Rows(nRow).FindControl("ddTimeOff"), DropDownList).SelectedValue, objTimesheetDetailTime.Duration, objTimesheetDetailTime.TimesheetDate, objTimesheetDetailTime.Description)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                End If
                'Next day
                iCountDays += 1
            Next
        End If

    End Function

    Private Sub ddEmployee_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddEmployee.SelectedIndexChanged
        ' Resets and rebinds the whole grid for the newly chosen employee before the timer
        ' button's visibility is worked out.
        ClearValue(False)
        FillTimesheetStatusRadioList()
        DataGrid()
        If objTimesheetSetup.UseGeoMap = True Then
            ' The geo script is registered again after each rebind because the grid's hidden
            ' fields are recreated.
            ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
        End If

        If objTimesheet Is Nothing Then

        Else
            ' The timer button can only appear while the loaded timesheet carries one of two fixed
            ' status ids. Any other status hides it, and no loaded timesheet leaves it as it was.
            If objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                ' Compares whole days, using the current time converted into the employee's time
                ' zone. The button shows only when that day falls between the "startday" and
                ' "EndDay" ViewState values, inclusive.
                If CDate(Me.ViewState("startday")) <= TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString And CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CDate(Me.ViewState("EndDay")) Then
                    btnStartTimer.Visible = True
                Else
                    btnStartTimer.Visible = False
                End If
            Else
                btnStartTimer.Visible = False
            End If
        End If

    End Sub

    Protected Sub ddProject_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim dropdown As DropDownList = CType(sender, DropDownList)
        ' The dropdown sits inside a grid row, so its naming container gives the row index used
        ' for the sibling controls.
        Dim row As GridViewRow = dropdown.NamingContainer
        Dim nRow As Integer = row.RowIndex

        Dim objProject As New TTS.Project
        Dim objProjects As New TTS.Projects

        Dim strProjectId As String = dropdown.SelectedValue

        ' Tasks are refilled before the client is set, so the task list follows the newly chosen
        ' project.
        FillValueGrdTaskDropDown(nRow)

        objProject = objProjects.GetById(strProjectId)
        ' Keeps the row's client dropdown consistent with the chosen project's client.
        CType(Grd.Rows(nRow).FindControl("ddClient"), DropDownList).SelectedValue = objProject.ClientId.ToString
        AddDescription()
    End Sub

    Private Sub FillValueGrdTaskDropDown(ByVal nRow As Integer)
        ' The two time-off rows have no task dropdown to fill, so they are left alone.
        If nRow = Grd.Rows.Count - 3 Or nRow = Grd.Rows.Count - 2 Then

        Else
            Dim _ddTask As DropDownList = CType(Grd.Rows(nRow).FindControl("ddTask"), DropDownList)

            If CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList).SelectedIndex <> -1 Then
                Dim _ddProject As DropDownList = CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList)

                Dim _Tasks As New TTS.Tasks
                Dim _arrTasks As New System.Collections.ArrayList

                ' When no timesheet id is in ViewState a fixed id is passed as a filter, otherwise
                ' an empty one. Employees holding either of the two listed roles get no employee
                ' filter; all others see only tasks for their own employee id. Tasks are also
                ' filtered by the period's start day.
                _arrTasks = _
                    _Tasks.GetTasks(True, "", 0, _ddProject.SelectedValue, "", _
                    "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", _
                    "", False, False, False, False, False, 0, 0, 0, "", "", _
                    0, "", 0, #1/1/1900#, #1/1/1900#, IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                    Session("ses_objEmployee").AccountId.ToString, _
                    "", "", "", "", "", "", "", "", "", "", "", _
                    IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", Me.ViewState("startday"))

                _ddTask.DataValueField = "TaskId"
                _ddTask.DataTextField = "TaskName"
                _ddTask.DataSource = _arrTasks
                _ddTask.DataBind()
            Else
                ' With no project selected, the task list is emptied so no stale task from another
                ' project can be saved.
                _ddTask.Items.Clear()
                _ddTask.DataBind()
            End If
        End If
    End Sub

    Protected Sub ddClient_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim dropdown As DropDownList = CType(sender, DropDownList)
        Dim row As GridViewRow = dropdown.NamingContainer
        Dim nRow As Integer = row.RowIndex
        Dim strClientId As String = dropdown.SelectedValue

        ' Projects must be rebound first. After binding, a DropDownList with items reports its
        ' first item as selected, so the task refill below uses that project.
        FillValueGrdProjectDropDown(nRow, strClientId)

        FillValueGrdTaskDropDown(nRow)
        UpdateDescription()
    End Sub

    Private Sub FillValueGrdProjectDropDown(ByVal nRow As Integer, ByVal strClientId As String)
        If nRow = Grd.Rows.Count - 3 Or nRow = Grd.Rows.Count - 2 Then

        Else
            Dim _ddProject As DropDownList = CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList)

            Dim _Projects As New TTS.Projects
            Dim _arrProjects As New System.Collections.ArrayList

            ' Uses the same timesheet-id, role and start-day filters as the task query, plus the
            ' chosen client id.
            _arrProjects = _
                _Projects.GetProjects(True, "", 0, "", strClientId, "", "", _
                "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, _
                False, 0, "", "", IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                Session("ses_objEmployee").AccountId.ToString, _
                "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", _
                IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", Me.ViewState("startday"))

            _ddProject.DataValueField = "ProjectId"
            _ddProject.DataTextField = "ProjectName"
            _ddProject.DataSource = _arrProjects
            _ddProject.DataBind()
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click

        ' Deleting needs a saved timesheet id. Without one nothing is deleted or rebound.
        If Not ViewState("TimesheetId") Is Nothing Then
            DeleteRecords(ViewState("TimesheetId"))
            ClearValue(True)
            DataGrid()
            If objTimesheetSetup.UseGeoMap = True Then
                ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
            End If
        End If
        ' Runs whether or not anything was deleted.
        UpdateDescription()
    End Sub
End Class
