' Saves the daily timesheet grid and keeps hour totals and time-off balances in step with it.
' SaveValuesTimesheetDetail walks the grid rows and turns each validated row into a
' TTS.TimesheetDetail. It saves that detail, records its times, and has
' UpdateTotalHoursOfTimesheetDetail re-sum that one detail. Once every row is done,
' UpdateTotalHoursOfTimesheet re-sums the whole timesheet. SaveTimeOffType replaces an employee's
' time off for one date and passes the replaced amount to UpdateEmployeeTimeOffStatus, which
' shifts the balances by the difference. The methods share the page's objTimesheet,
' objTimesheetDetails, objTimesheetDetailTimes and the session employee, and on a caught error
' they store the exception in the session and redirect to ErrorPage.aspx.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports System.Web
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web.Configuration




Imports TTS

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page


#Region "Leave Functinality"

    ''' <summary>
    ''' Rows that fail SaveGridValidation are skipped without stopping the loop, and the timesheet
    ''' total is recomputed only once, after every row has been handled.
    ''' </summary>
    Private Sub SaveValuesTimesheetDetail()

        For count As Integer = 0 To Grd.Rows.Count - 1

            If SaveGridValidation(count) = True Then

                ' Row roles depend on position. Rows before the last three are work rows, the
                ' third- and second-to-last rows are time-off rows, and the last row is never
                ' saved. For a 6-row grid, indexes 0 to 2 are work rows, indexes 3 and 4 are time
                ' off, and index 5 is skipped.
                If (count < Grd.Rows.Count - 3) Then
                    Dim objTimesheetDetail As New TTS.TimesheetDetail
                    Dim strClientId As String = CType(Grd.Rows(count).FindControl("ddClient"), DropDownList).SelectedValue
                    Dim strProjectId As String = CType(Grd.Rows(count).FindControl("ddProject"), DropDownList).SelectedValue
                    Dim strTaskId As String = CType(Grd.Rows(count).FindControl("ddTask"), DropDownList).SelectedValue
                    Dim strCostCenterId As String = CType(Grd.Rows(count).FindControl("ddCostCenter"), DropDownList).SelectedValue
                    Dim strWorkTypeId As String = CType(Grd.Rows(count).FindControl("ddWorkType"), DropDownList).SelectedValue

                    Dim strTimesheetDetailId As String = CType(Grd.Rows(count).FindControl("LabTimesheetDetailId"), Label).Text

                    ' A non-empty hidden detail id means the row already has a stored detail, so
                    ' it is reloaded and only the modification stamp changes. Otherwise a new
                    ' detail gets creation stamps, the status chosen in ddTimesheetStatus and zero
                    ' billable hours.
                    If strTimesheetDetailId.Length > 0 Then
                        objTimesheetDetail = objTimesheetDetails.GetById(strTimesheetDetailId)
                        ' Timestamps are converted to the session employee's time zone;
                        ' FindSystemTimeZoneById throws if that id is not known to the system.
                        objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimesheetDetail.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                    Else
                        objTimesheetDetail.StatusId = New Guid(ddTimesheetStatus.SelectedItem.Value)
                        objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimesheetDetail.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                        objTimesheetDetail.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimesheetDetail.BillableHours = 0.0
                    End If
                    objTimesheetDetail.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                    objTimesheetDetail.ClientId = New Guid(strClientId)

                    ' An empty project or task selection is stored as the zero Guid, because New
                    ' Guid on an empty string would throw.
                    If strProjectId.Length > 0 Then
                        objTimesheetDetail.ProjectId = New Guid(strProjectId)
                    Else
                        objTimesheetDetail.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")
                    End If
                    If strTaskId.Length > 0 Then
                        objTimesheetDetail.TaskId = New Guid(strTaskId)
                    Else
                        objTimesheetDetail.TaskId = New Guid("00000000-0000-0000-0000-000000000000")
                    End If
                    ' Cost centre and work type are written only when the setup shows those
                    ' columns. Otherwise a reloaded detail keeps its stored ids and a new detail
                    ' keeps the object's defaults.
                    If objTimesheetSetup.ShowCostCenterinTimeSheet = True Then
                        If strCostCenterId.Length > 0 Then
                            objTimesheetDetail.CostCenterId = New Guid(strCostCenterId)
                        Else
                            objTimesheetDetail.CostCenterId = New Guid("00000000-0000-0000-0000-000000000000")
                        End If
                    End If
                    If objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then
                        If strWorkTypeId.Length > 0 Then
                            objTimesheetDetail.WorkTypeId = New Guid(strWorkTypeId)
                        Else
                            objTimesheetDetail.WorkTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                        End If
                    End If
                    objTimesheetDetail.TimesheetId = objTimesheet.TimesheetId
                    ' The detail is saved first, and the returned object replaces the local one,
                    ' so SaveTimesheetDetailTime and the Task lookup below work on the object as
                    ' returned by Save.
                    Try
                        objTimesheetDetail = DirectCast((objTimesheetDetails.Save(objTimesheetDetail, True, True)), TTS.TimesheetDetail)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        ' Response.Redirect ends the request here, so no later row and no
                        ' timesheet total is processed after a failed save.
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                    ' The task's Billable flag decides which bucket receives the row's hours and
                    ' the other bucket is zeroed, so a detail never holds both. TotalDuration is
                    ' the ConvertDecimalIntoHours form of whichever bucket is set.
                    If (objTimesheetDetail.Task().Billable = True) Then
                        objTimesheetDetail.BillableHours = SaveTimesheetDetailTime(count, objTimesheetDetail)
                        objTimesheetDetail.NonBillableHours = 0.0
                        objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(objTimesheetDetail.BillableHours)
                    Else
                        objTimesheetDetail.BillableHours = 0.0
                        objTimesheetDetail.NonBillableHours = SaveTimesheetDetailTime(count, objTimesheetDetail)
                        objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(objTimesheetDetail.NonBillableHours)
                    End If
                    ' Work rows never carry an absence type.
                    objTimesheetDetail.AbsenceTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                    Try
                        ' This second save stores the hours. UpdateTotalHoursOfTimesheetDetail
                        ' then re-sums the stored time entries and saves again, so the final hours
                        ' come from storage rather than from SaveTimesheetDetailTime's return
                        ' value.
                        objTimesheetDetail = DirectCast((objTimesheetDetails.Save(objTimesheetDetail, True, True)), TTS.TimesheetDetail)
                        UpdateTotalHoursOfTimesheetDetail(objTimesheetDetail)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                ElseIf count = Grd.Rows.Count - 3 Or count = Grd.Rows.Count - 2 Then
                    Dim objTimesheetDetail As New TTS.TimesheetDetail
                    Dim strClientId As String = CType(Grd.Rows(count).FindControl("ddClient"), DropDownList).SelectedValue
                    Dim strTimeOffId As String = CType(Grd.Rows(count).FindControl("ddTimeOff"), DropDownList).SelectedValue
                    Dim strTimesheetDetailId As String = CType(Grd.Rows(count).FindControl("LabTimesheetDetailId"), Label).Text

                    If strTimesheetDetailId.Length > 0 Then
                        objTimesheetDetail = objTimesheetDetails.GetById(strTimesheetDetailId)
                        objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimesheetDetail.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                    Else
                        objTimesheetDetail.StatusId = New Guid(ddTimesheetStatus.SelectedItem.Value)
                        objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimesheetDetail.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString())
                        objTimesheetDetail.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimesheetDetail.BillableHours = 0.0
                    End If
                    objTimesheetDetail.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                    objTimesheetDetail.ClientId = New Guid(strClientId)

                    objTimesheetDetail.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")

                    objTimesheetDetail.TaskId = New Guid("00000000-0000-0000-0000-000000000000")
                    objTimesheetDetail.CostCenterId = New Guid("00000000-0000-0000-0000-000000000000")
                    objTimesheetDetail.WorkTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                    objTimesheetDetail.TimesheetId = objTimesheet.TimesheetId
                    ' An empty time-off selection becomes the zero Guid, as with empty project and
                    ' task ids on work rows.
                    If strTimeOffId.Length > 0 Then
                        objTimesheetDetail.AbsenceTypeId = New Guid(strTimeOffId)
                    Else
                        objTimesheetDetail.AbsenceTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                    End If

                    Try
                        objTimesheetDetail = DirectCast((objTimesheetDetails.Save(objTimesheetDetail, True, True)), TTS.TimesheetDetail)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                    ' Same billable split, second save and re-sum as for work rows.
                    If (objTimesheetDetail.Task.Billable = True) Then
                        objTimesheetDetail.BillableHours = SaveTimesheetDetailTime(count, objTimesheetDetail)
                        objTimesheetDetail.NonBillableHours = 0.0
                        objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(objTimesheetDetail.BillableHours)
                    Else
                        objTimesheetDetail.BillableHours = 0.0
                        objTimesheetDetail.NonBillableHours = SaveTimesheetDetailTime(count, objTimesheetDetail)
                        objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(objTimesheetDetail.NonBillableHours)
                    End If
                    Try
                        objTimesheetDetail = objTimesheetDetails.Save(objTimesheetDetail, True, True)
                        UpdateTotalHoursOfTimesheetDetail(objTimesheetDetail)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                End If
            End If
        Next

        ' Runs once after the loop because it re-reads every detail of the timesheet from storage,
        ' including those saved above.
        UpdateTotalHoursOfTimesheet()

    End Sub

    ''' <summary>
    ''' Recomputes one detail's hours from its stored time entries, ignoring any hours already on
    ''' the object. For example, entries of 2.5 and 1.75 sum to 4.25, which for a billable task
    ''' gives BillableHours 4.25 and NonBillableHours 0. The changes land on the caller's object,
    ''' but the object returned by Save is discarded.
    ''' </summary>
    Private Sub UpdateTotalHoursOfTimesheetDetail(ByRef objTimesheetDetail As TTS.TimesheetDetail)

        Dim objTimesheetDetailTimes As New TimesheetDetailTimes
        Dim arrTimesheetDetailTimes As New ArrayList
        ' Besides the detail id, the query passes True flags, empty strings, zeros and the
        ' 1/1/1900 date for its other arguments. Unlike the timesheet-wide query below, it passes
        ' no account id.
        arrTimesheetDetailTimes = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0.0, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", True, "", 0.0, 0.0)
        ' With no stored entries the total stays 0, so both hour buckets end up zero.
        Dim decTotalDuration As Decimal = 0
        For Each objTimesheetDetailTimeLoopVariable As TimesheetDetailTime In arrTimesheetDetailTimes
            decTotalDuration += objTimesheetDetailTimeLoopVariable.TimeHours
        Next

        If (objTimesheetDetail.Task.Billable = True) Then
            objTimesheetDetail.BillableHours = decTotalDuration
            objTimesheetDetail.NonBillableHours = 0.0
            objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(decTotalDuration)
        Else
            objTimesheetDetail.BillableHours = 0.0
            objTimesheetDetail.NonBillableHours = decTotalDuration
            objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(decTotalDuration)
        End If

        Try
            objTimesheetDetails.Save(objTimesheetDetail, True, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' TotalHours is the sum of every stored time entry of every detail on objTimesheet, time-off
    ''' details included, read back from storage rather than from the grid. For example, two details
    ''' whose entries sum to 3 and 4.5 give TotalHours 7.5.
    ''' </summary>
    Private Sub UpdateTotalHoursOfTimesheet()

        Dim arrTimesheetDetailTimes As New ArrayList
        Dim arrTimesheetDetails As New ArrayList
        ' Details are filtered by the timesheet id and the session employee's account id.
        arrTimesheetDetails = objTimesheetDetails.GetTimesheetDetails(True, "", objTimesheet.TimesheetId.ToString, "", "", "", "", "", 0.0, 0.0, 0.0, 0.0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "")
        ' Not explicitly initialised; a VB Decimal starts at 0, so a timesheet with no details is
        ' saved with 0 hours.
        Dim decTotalDuration As Decimal
        For Each objTimesheetDetail As TTS.TimesheetDetail In arrTimesheetDetails
            ' Uses the page's shared objTimesheetDetailTimes rather than a local instance, and
            ' filters entries by the session account id.
            arrTimesheetDetailTimes = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString(), 0.0, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", True, "", 0.0, 0.0)
            For Each objTimesheetDetailTimeLoopVariable As TimesheetDetailTime In arrTimesheetDetailTimes
                decTotalDuration += objTimesheetDetailTimeLoopVariable.TimeHours
            Next
        Next
        objTimesheet.TotalHours = decTotalDuration
        objTimesheet.TotalDuration = Utilities.ConvertDecimalIntoHours(decTotalDuration)

        ' Any exception is sent to the error page here, not only TSException.
        Try
            objTimesheet = DirectCast(objTimesheets.Save(objTimesheet, True, True), TTS.Timesheet)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selected employee's time off on one date with a single-day entry of dcHour
    ''' hours. The existing time for that date is deleted first, and the Integer returned by the
    ''' delete is passed on so balances can be corrected.
    ''' </summary>
    Private Sub SaveTimeOffType(ByVal strTimeOffTypeId As String, ByVal dcHour As Decimal, ByVal dtDate As Date, ByVal strDescription As String)
        Dim objEmployeeTimeOff As New EmployeeTimeOff
        Dim objEmployeeTimeOffs As New EmployeeTimeOffs
        Dim OldLeaveAmount As Integer = 0

        Try
            ' The delete runs before the new entry is built; its return value is later subtracted
            ' from Consumed and added back to Available.
            OldLeaveAmount = objEmployeeTimeOffs.DeleteEmployeeTimeOffTime(ddEmployee.SelectedValue(), dtDate)
            ' Account and creator come from the session employee, while the employee the time off
            ' belongs to comes from ddEmployee.
            objEmployeeTimeOff.AccountId = Session("ses_objEmployee").AccountId
            objEmployeeTimeOff.CreatedById = Session("ses_objEmployee").EmployeeId
            objEmployeeTimeOff.DayOff = 1
            objEmployeeTimeOff.Description = strDescription
            objEmployeeTimeOff.EmployeeId = New Guid(ddEmployee.SelectedValue())
            ' Start and end are the same date, so the entry covers exactly one day.
            objEmployeeTimeOff.EndDate = dtDate
            objEmployeeTimeOff.HoursOff = dcHour

            objEmployeeTimeOff.StartDate = dtDate
            objEmployeeTimeOff.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            ' Status is set to a fixed status id, and IsTimesheet marks the entry as coming from
            ' the timesheet.
            objEmployeeTimeOff.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
            objEmployeeTimeOff.SubmittedDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmployeeTimeOff.TimeOffPolicyId = Session("ses_objEmployee").EmployeeTimeOffPolicyId
            objEmployeeTimeOff.TimeOffTypeId = New Guid(strTimeOffTypeId)
            objEmployeeTimeOff.IsTimesheet = True
            ' The saved object, not the one built above, is what the balance update reads HoursOff
            ' and ids from.
            objEmployeeTimeOff = objEmployeeTimeOffs.Save(objEmployeeTimeOff, True, True)
            UpdateEmployeeTimeOffStatus(objEmployeeTimeOff, OldLeaveAmount)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub


    ''' <summary>
    ''' Adjusts every balance row for the entry's employee, time-off type and the session account by
    ''' the new hours minus OldLeave.
    ''' </summary>
    Private Sub UpdateEmployeeTimeOffStatus(ByVal objEmployeeTimeOff As EmployeeTimeOff, ByVal OldLeave As Integer)
        Dim objEmployeeTimeOffStatuss As New EmployeeTimeOffStatuss
        Dim arrEmployeeTimeOffStatuss As New ArrayList

        Try

            arrEmployeeTimeOffStatuss = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatuss(True, "", objEmployeeTimeOff.EmployeeId.ToString(), objEmployeeTimeOff.TimeOffTypeId.ToString(), 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "")

            For Each objEmployeeTimeOffStatus As TTS.EmployeeTimeOffStatus In arrEmployeeTimeOffStatuss
                ' CInt rounds to the nearest whole number with ties to even, so fractional hours
                ' are lost; Consumed 10 plus 2.5 gives 12. Example with OldLeave 8, HoursOff 4,
                ' Consumed 20 and Available 10: these two lines give 24 and 6, and the OldLeave
                ' correction gives 16 and 14, a net release of 4 hours.
                objEmployeeTimeOffStatus.Consumed = CInt(objEmployeeTimeOffStatus.Consumed + objEmployeeTimeOff.HoursOff)
                objEmployeeTimeOffStatus.Available = CInt(objEmployeeTimeOffStatus.Available - objEmployeeTimeOff.HoursOff)
                objEmployeeTimeOffStatus.Consumed = objEmployeeTimeOffStatus.Consumed - OldLeave
                objEmployeeTimeOffStatus.Available = objEmployeeTimeOffStatus.Available + OldLeave
                ' Saved with False as the first flag, unlike the other saves here, which pass
                ' True, True.
                objEmployeeTimeOffStatuss.Save(objEmployeeTimeOffStatus, False, True)
            Next

        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

#End Region

End Class
