' Handles daily timesheet entry on this page: it saves each grid row's time, clock, location and
' completion values, and keeps the client, project and task dropdowns of a row in step with one
' another. The rows before the last three are ordinary work rows. The third- and second-to-last
' rows are time-off rows that use a time-off dropdown and take no clock, location or task data.
' The selector handlers rebuild lists from the service objects and then refresh the row
' description. Choosing another employee or deleting the timesheet rebinds the grid and
' re-registers the client-side geo script when the setup asks for it.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS
Imports System.Web.UI.WebControls.WebControl
Imports System.Threading
Imports System.ServiceModel
Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Saves the single day's time for one grid row and returns the hours it counted. A row index
    ''' below Count - 3 is treated as a work row, and Count - 3 or Count - 2 as a time-off row. Any
    ''' other index, such as the last row, saves nothing and returns 0. A failed save stores the
    ''' exception in the session and redirects to the error page.
    ''' </summary>
    Private Function SaveTimesheetDetailTime(ByVal nRow As Integer, ByVal objTimesheetDetail As TTS.TimesheetDetail) As Decimal
        Dim decReturn As Decimal = 0
        ' nDay stays 1, so every control lookup below resolves names like "txtDay1Hours" and
        ' "HF1".
        Dim nDay As Integer = 1

        Dim bTimesUnchanged As Boolean

        ' Work rows are handled here: they can carry clock in/out values, geo coordinates and a
        ' completion percentage.
        If nRow < Grd.Rows.Count - 3 Then
            ' The range 4 To 4 makes this loop run exactly once, and nColumn is not used inside
            ' it.
            For nColumn As Integer = 4 To 4
                bTimesUnchanged = False

                ' "__:__" is the empty input-mask text. A row whose hours were never typed is
                ' skipped entirely and adds nothing to the total.
                If CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Hours"), TextBox).Text <> "__:__" Then
                    Dim objTimesheetDetailTimesArray As New ArrayList
                    Dim objTimesheetDetailTime As New TimesheetDetailTime
                    ' Looks up the existing time record for this detail, the date shown in labDate
                    ' and the session employee's account. If one is found, it is updated and
                    ' stamped with modification data; otherwise a new record is stamped with
                    ' creation data.
                    objTimesheetDetailTimesArray = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0, "", "", CDate(labDate.Text), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0, 0)
                    If objTimesheetDetailTimesArray.Count > 0 Then
                        objTimesheetDetailTime = objTimesheetDetailTimesArray(0)
                        objTimesheetDetailTime.ModificationDate = objTimesheetDetail.ModificationDate
                        objTimesheetDetailTime.ModifyById = objTimesheetDetail.ModifyById
                    Else
                        objTimesheetDetailTime.CreatedById = objTimesheetDetail.CreatedById
                        objTimesheetDetailTime.CreationDate = objTimesheetDetail.CreationDate
                    End If

                    objTimesheetDetailTime.AccountId = objTimesheetDetail.AccountId
                    objTimesheetDetailTime.Description = CType(Grd.Rows(nRow).FindControl("txtDescription" + nDay.ToString()), TextBox).Text
                    objTimesheetDetailTime.StatusChangeDate = objTimesheetDetail.StatusChangeDate
                    objTimesheetDetailTime.StatusId = objTimesheetDetail.StatusId

                    ' The clock times are stored on the fixed 1/1/1900 date, so only the time of
                    ' day matters. An input like "09:15" becomes 1/1/1900 09:15.
                    If objTimesheetSetup.ShowClockStartEnd Then
                        Dim sTimeInValue As String = CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "In"), TextBox).Text
                        Dim sTimeOutValue As String = CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Out"), TextBox).Text

                        ' When both clock times are filled and equal the stored ones on the
                        ' 1/1/1900 date base, bTimesUnchanged makes the Save below be skipped for
                        ' this row.
                        If sTimeInValue <> "__:__" And sTimeInValue.Length > 0 And sTimeOutValue <> "__:__" And sTimeOutValue.Length > 0 Then
                            If objTimesheetDetailTime.TimeIn = CDate(CStr(#1/1/1900#) & " " & sTimeInValue) And
                                objTimesheetDetailTime.TimeOut = CDate(CStr(#1/1/1900#) & " " & sTimeOutValue) Then
                                bTimesUnchanged = True
                            End If
                        End If

                        ' Each clock value is assigned only when it is filled in. This leaves a
                        ' blank In or Out field at its stored value.
                        If sTimeInValue <> "__:__" And sTimeInValue.Length > 0 Then
                            objTimesheetDetailTime.TimeIn = CDate(CStr(#1/1/1900#) & " " & sTimeInValue)
                        End If

                        If sTimeOutValue <> "__:__" And sTimeOutValue.Length > 0 Then
                            objTimesheetDetailTime.TimeOut = CDate(CStr(#1/1/1900#) & " " & sTimeOutValue)
                        End If

                    End If


                    ' "07:30" becomes 7.30 before conversion. Duration keeps that raw 7.30, while
                    ' TimeHours holds the value returned by ConvertHoursIntoDecimal.
                    objTimesheetDetailTime.TimeHours = Utilities.ConvertHoursIntoDecimal(CDec(CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Hours"), TextBox).Text.Replace(":", ".")))
                    objTimesheetDetailTime.Duration = CDec(CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Hours"), TextBox).Text.Replace(":", "."))

                    objTimesheetDetailTime.TimesheetDate = CDate(labDate.Text)
                    objTimesheetDetailTime.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId

                    ' The hidden field holds "latitude$longitude$geolocation". The value is split
                    ' three times, so it must contain at least two "$" separators or the indexing
                    ' fails.
                    If CType(Grd.Rows(nRow).FindControl("HF" + nDay.ToString()), HiddenField).Value <> "" Then
                        objTimesheetDetailTime.Latitude = CType(Grd.Rows(nRow).FindControl("HF" + nDay.ToString()), HiddenField).Value.Split("$")(0)
                        objTimesheetDetailTime.Longitude = CType(Grd.Rows(nRow).FindControl("HF" + nDay.ToString()), HiddenField).Value.Split("$")(1)
                        objTimesheetDetailTime.GeoLocation = CType(Grd.Rows(nRow).FindControl("HF" + nDay.ToString()), HiddenField).Value.Split("$")(2)
                    End If

                    If objTimesheetSetup.ShowTaskPercentageInTimesheet Then
                        ' An empty percentage box is stored as 0.
                        objTimesheetDetailTime.PersentageCompleted = IIf(CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Per"), TextBox).Text.Length > 0, CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Per"), TextBox).Text, 0)

                    End If

                    ' The hours are added to the total even when the save below is skipped because
                    ' the clock times did not change.
                    decReturn += objTimesheetDetailTime.TimeHours

                    Try
                        If Not bTimesUnchanged Then objTimesheetDetailTimes.Save(objTimesheetDetailTime, False, True)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                End If
            Next
        ElseIf nRow = Grd.Rows.Count - 3 Or nRow = Grd.Rows.Count - 2 Then
            For nColumn As Integer = 4 To 4
                If CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Hours"), TextBox).Text <> "__:__" Then
                    Dim objTimesheetDetailTimesArray As New ArrayList
                    Dim objTimesheetDetailTime As New TimesheetDetailTime
                    objTimesheetDetailTimesArray = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0, "", "", CDate(labDate.Text), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0, 0)
                    If objTimesheetDetailTimesArray.Count > 0 Then
                        objTimesheetDetailTime = objTimesheetDetailTimesArray(0)
                        objTimesheetDetailTime.ModificationDate = objTimesheetDetail.ModificationDate
                        objTimesheetDetailTime.ModifyById = objTimesheetDetail.ModifyById
                    Else
                        objTimesheetDetailTime.CreatedById = objTimesheetDetail.CreatedById
                        objTimesheetDetailTime.CreationDate = objTimesheetDetail.CreationDate
                    End If

                    objTimesheetDetailTime.AccountId = objTimesheetDetail.AccountId
                    objTimesheetDetailTime.StatusChangeDate = objTimesheetDetail.StatusChangeDate
                    objTimesheetDetailTime.StatusId = objTimesheetDetail.StatusId
                    objTimesheetDetailTime.TimeHours = Utilities.ConvertHoursIntoDecimal(CDec(CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Hours"), TextBox).Text.Replace(":", ".")))
                    objTimesheetDetailTime.Duration = CDec(CType(Grd.Rows(nRow).FindControl("txtDay" + nDay.ToString() + "Hours"), TextBox).Text.Replace(":", "."))

                    objTimesheetDetailTime.TimesheetDate = CDate(labDate.Text)
                    objTimesheetDetailTime.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId
                    objTimesheetDetailTime.Description = CType(Grd.Rows(nRow).FindControl("txtDescription" + nDay.ToString()), TextBox).Text

                    decReturn += objTimesheetDetailTime.TimeHours
                    Try
                        objTimesheetDetailTimes.Save(objTimesheetDetailTime, False, True)
                        ' The time-off type is saved after the time record, using the row's
                        ' ddTimeOff selection and the same duration, date and description.
                        SaveTimeOffType(CType(Grd.Rows(nRow).FindControl("ddTimeOff"), DropDownList).SelectedValue, objTimesheetDetailTime.Duration, objTimesheetDetailTime.TimesheetDate, objTimesheetDetailTime.Description)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try

                End If
            Next
        End If

        Return decReturn

    End Function


    ''' <summary>
    ''' Reloads the page for the newly selected employee: it clears the values, refills the status
    ''' list, and rebinds the time grid and the attendance grid.
    ''' </summary>
    Private Sub ddEmployee_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddEmployee.SelectedIndexChanged
        ClearValue(False, "")
        FillTimesheetStatusRadioList()
        DataGrid()
        If objTimesheetSetup.UseGeoMap Then
            ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
        End If
        ClearValueEmployeeAttendance()
        DataGridEmployeeAttendance()
        If Me.objTimesheet IsNot Nothing Then
            ' The timer button is offered only for two specific timesheet status ids, and only
            ' when today falls within the displayed period. When objTimesheet is Nothing, the
            ' button's visibility is left as it was.
            If Me.objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or Me.objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                ' "Today" is the current time converted to the session employee's time zone and
                ' truncated to its date. It is compared inclusively against the startday and
                ' EndDay values held in ViewState.
                If CType(Me.ViewState("startday"), Date) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue())).ToShortDateString) And CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue())).ToShortDateString) <= CType(Me.ViewState("EndDay"), Date) Then
                    btnStartTimer.Visible = True
                Else
                    btnStartTimer.Visible = False
                End If
            Else
                btnStartTimer.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wired from markup for the project dropdown inside a grid row. The row is found through the
    ''' control's NamingContainer.
    ''' </summary>
    Protected Sub ddProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ddProject As DropDownList
        Dim objProject As New TTS.Project
        Dim objProjects As New Projects()
        ddProject = CType(sender, DropDownList)
        Dim objRow As GridViewRow = CType(ddProject.NamingContainer, GridViewRow)

        ' The task list is refilled before the client is synced, so the task choices always match
        ' the newly chosen project.
        FillValueGrdTaskDropDown(objRow.RowIndex)

        objProject = objProjects.GetById(ddProject.SelectedValue)
        ' Sets the row's client dropdown to the selected project's client. This throws if that
        ' client id is not among the dropdown's items.
        CType(Grd.Rows(objRow.RowIndex).FindControl("ddClient"), DropDownList).SelectedValue = objProject.ClientId.ToString

        AddDescription()
    End Sub

    ''' <summary>
    ''' Rebuilds a row's task list for the selected project. It does nothing when no project is
    ''' selected or when the row is one of the two time-off rows.
    ''' </summary>
    Private Sub FillValueGrdTaskDropDown(ByVal nRow As Integer)
        Dim ddTask As DropDownList = CType(Grd.Rows(nRow).FindControl("ddTask"), DropDownList)
        If CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList).SelectedIndex <> -1 Then

            If Not (nRow = Grd.Rows.Count - 3 Or nRow = Grd.Rows.Count - 2) Then
                Dim ddProject As DropDownList = CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList)
                Dim objTasks As New Tasks
                Dim arrTasks As New ArrayList()
                ' If the session employee passes the role check, an empty employee filter is
                ' passed; otherwise the list is limited to that employee's id. The list is also
                ' filtered by account and the period start in ViewState("startday").
                arrTasks = objTasks.GetTasks(True, "", 0, ddProject.SelectedValue, "", "", "", "", "", "", 0,
                                          0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", CStr(Me.ViewState("startday")))
                ddTask.DataValueField = "TaskId"
                ddTask.DataTextField = "TaskName"
                ddTask.DataSource = arrTasks
                ' The old items are cleared before binding so that tasks from the previous project
                ' do not remain in the list.
                ddTask.Items.Clear()
                ddTask.DataBind()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Changing the client rebuilds the row's project list and then its task list. The task refill
    ''' reads the project selection left after the rebind.
    ''' </summary>
    Protected Sub ddClient_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ddClient As DropDownList = CType(sender, DropDownList)
        Dim objRow As GridViewRow = CType(ddClient.NamingContainer, GridViewRow)

        Dim strClientId As String = ddClient.SelectedValue

        FillValueGrdProjectDropDown(objRow.RowIndex, strClientId)
        FillValueGrdTaskDropDown(objRow.RowIndex)
        UpdateDescription()

    End Sub
    ''' <summary>
    ''' Rebuilds a work row's project list for the given client, applying the same account,
    ''' role-based employee and period-start filters as the task list.
    ''' </summary>
    Private Sub FillValueGrdProjectDropDown(ByVal nRow As Integer, ByVal strClientId As String)
        If Not (nRow = Grd.Rows.Count - 3 Or nRow = Grd.Rows.Count - 2) Then
            Dim ddProject As DropDownList = CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList)
            Dim objProjects As New Projects
            Dim arrProjects As New ArrayList()
            arrProjects = objProjects.GetProjects(True, "", 0, "", strClientId, "", "", "", "", "", #1/1/1900#,
                                          #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", CStr(Me.ViewState("startday")))
            ddProject.DataValueField = "ProjectId"
            ddProject.DataTextField = "ProjectName"
            ddProject.DataSource = arrProjects
            ddProject.DataBind()

        End If
    End Sub

    ''' <summary>
    ''' Deletion runs only when a timesheet id is held in ViewState. Afterwards the page state is
    ''' reset, so the next save starts a new timesheet.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If Me.ViewState("TimesheetId") IsNot Nothing Then
            Dim strTimesheetId As String
            strTimesheetId = CType(Me.ViewState("TimesheetId"), String)

            DeleteRecords(strTimesheetId)

            ClearValue(True, "")
            ' Both ViewState keys are cleared so that later postbacks no longer refer to the
            ' deleted timesheet.
            Me.ViewState("IDExpr") = Nothing
            Me.ViewState("TimesheetId") = Nothing

            objTimesheet = Nothing
            objTimesheetDetail = Nothing

            txtTimeEntryDate.Text = ""


            ' The grid is rebound after the state reset so that it shows an empty timesheet.
            DataGrid()
            If objTimesheetSetup.UseGeoMap Then
                ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
            End If

        End If
        ' Runs even when there was nothing to delete.
        UpdateDescription()

    End Sub
End Class
