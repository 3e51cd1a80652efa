' Saves a timesheet header, its grid rows and per-day time-off records for the employee chosen on
' the page. GetValuseTimesheet fills the shared objTimesheet from the form controls, the session
' employee and ViewState, then saves it. SaveValuesTimesheetDetail then walks the grid and links
' each saved row to objTimesheet.TimesheetId, so the header has to be saved first. SaveTimeOffType
' replaces one date's time-off entry and passes the hours it removed to
' UpdateEmployeeTimeOffStatus, which rebalances the employee's totals. Where a save raises
' TSException, the exception goes into Session("ses_objException") and the request redirects to
' ErrorPage.aspx.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms

Imports TTS
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Public Class Timesheet
    Inherits System.Web.UI.Page


#Region " Save "

    ''' <summary>
    ''' Builds objTimesheet from the page and saves it. A TimesheetId in ViewState marks an existing
    ''' timesheet, so only the modification fields are stamped. Without one, the status and creation
    ''' fields are filled instead.
    ''' </summary>
    Private Sub GetValuseTimesheet(Optional ByVal bEdit As Boolean = False)
        If ViewState("TimesheetId") IsNot Nothing Then
            objTimesheet.TimesheetId = New Guid(ViewState("TimesheetId").ToString)
            ' When the dropdown status differs from the current StatusId, the object returned by
            ' SetStatusGUID replaces objTimesheet, and the modification fields below are then set
            ' on that returned object.
            If Not objTimesheet.StatusId = New Guid(ddTimesheetStatus.SelectedItem.Value) Then
                objTimesheet = objTimesheets.SetStatusGUID(ViewState("TimesheetId").ToString, ddTimesheetStatus.SelectedItem.Value)
            End If
            ' Timestamps take the server's Now converted into the session employee's stored time
            ' zone. FindSystemTimeZoneById throws if that stored id is not a known system zone.
            objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheet.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        Else
            objTimesheet.StatusId = New Guid(ddTimesheetStatus.SelectedItem.Value)
            objTimesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheet.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            objTimesheet.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End If
        objTimesheet.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
        objTimesheet.EmployeeId = DropDownValue(ddEmployee)
        ' An empty date box is stored as 1/1/1900. Otherwise the text is converted implicitly from
        ' the Object that IIf returns, using the current culture.
        objTimesheet.TimeEntryDate = IIf(txtTimeEntryDate.Text = "", #1/1/1900#, txtTimeEntryDate.Text)
        ' The hh:mm text becomes a decimal by swapping the colon for a dot, so "7:30" reaches
        ' ConvertHoursIntoDecimal as 7.30. TotalDuration on the next line keeps that raw 7.30
        ' value.
        objTimesheet.TotalHours = TTS.Utilities.ConvertHoursIntoDecimal(CDec(IIf(txtTotalHours.Text = "", 0, txtTotalHours.Text.Replace(":", "."))))
        'for reporting we need only number of hours. its hh:mm. For following we need, so storing extra in decimal
        objTimesheet.TotalDuration = IIf(txtTotalHours.Text = "", 0, txtTotalHours.Text.Replace(":", "."))
        ' The period bounds come from the ViewState keys "startday" and "EndDay", which must
        ' already be set elsewhere on the page for this postback.
        objTimesheet.StartDate = CDate(ViewState("startday"))
        objTimesheet.EndDate = CDate(ViewState("EndDay"))
        objTimesheet.Description = txtDescription.Text
        ' Only these two period-type ids are copied from objWorkingDayType. Any other value leaves
        ' objTimesheet.TimesheetPeriodTypeId as it was.
        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "08098381-335f-4a03-b224-e7a19e1d6aa0" Then
            objTimesheet.TimesheetPeriodTypeId = New Guid("08098381-335f-4a03-b224-e7a19e1d6aa0")
        ElseIf objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
            objTimesheet.TimesheetPeriodTypeId = New Guid("2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd")
        End If
        ' The saved result replaces objTimesheet, so SaveValuesTimesheetDetail later reads the
        ' TimesheetId that the save produced. Response.Redirect ends the request here, so nothing
        ' after the catch runs on failure.
        Try
            Me.objTimesheet = objTimesheets.Save(objTimesheet, True, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Visits every grid row and saves those that pass SaveGridValidation. Rows before the last
    ''' three are work rows, the third- and second-to-last rows are time-off rows, and the last row
    ''' is never saved. With 8 rows, indexes 0–4 are work, 5 and 6 are time-off and 7 is skipped.
    ''' Each saved row is written twice: once through objTimesheetDetails.Save to get a stored
    ''' detail with its Task, then again after its hours are computed.
    ''' </summary>
    Private Sub SaveValuesTimesheetDetail()
        For n As Integer = 0 To Grd.Rows.Count - 1
            If SaveGridValidation(n) Then
                If n < Grd.Rows.Count - 3 Then
                    Dim objTimeSheetDtl As New TTS.TimesheetDetail
                    Dim strclientId As String = CType(Grd.Rows(n).FindControl("ddClient"), DropDownList).SelectedValue
                    Dim strProjectId As String = CType(Grd.Rows(n).FindControl("ddProject"), DropDownList).SelectedValue
                    Dim strTaskId As String = CType(Grd.Rows(n).FindControl("ddTask"), DropDownList).SelectedValue
                    Dim strCostCenterId As String = CType(Grd.Rows(n).FindControl("ddCostCenter"), DropDownList).SelectedValue
                    Dim strWorkType As String = CType(Grd.Rows(n).FindControl("ddWorkType"), DropDownList).SelectedValue
                    Dim strTimesheetDetailId As String = CType(Grd.Rows(n).FindControl("LabTimesheetDetailId"), Label).Text

                    ' The hidden label holds the existing detail id. When it is present, the
                    ' stored detail is loaded and only its modification fields change, so its
                    ' status and creation data are kept.
                    If strTimesheetDetailId.Length > 0 Then
                        objTimeSheetDtl = objTimesheetDetails.GetById(strTimesheetDetailId)
                        objTimeSheetDtl.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimeSheetDtl.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
                    Else
                        objTimeSheetDtl.StatusId = New Guid(ddTimesheetStatus.SelectedItem.Value)
                        objTimeSheetDtl.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimeSheetDtl.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
                        objTimeSheetDtl.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimeSheetDtl.BillableHours = 0
                    End If

                    objTimeSheetDtl.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                    ' A blank project or task selection is stored as New Guid rather than parsed,
                    ' because parsing an empty string would throw.
                    If strProjectId.Length > 0 Then
                        objTimeSheetDtl.ProjectId = New Guid(strProjectId)
                    Else
                        objTimeSheetDtl.ProjectId = New Guid
                    End If

                    If strTaskId.Length > 0 Then
                        objTimeSheetDtl.TaskId = New Guid(strTaskId)
                    Else
                        objTimeSheetDtl.TaskId = New Guid
                    End If

                    ' Cost center and work type are written only when the setup shows those
                    ' columns. Otherwise a loaded detail keeps its stored values and a new detail
                    ' keeps the object's defaults.
                    If objTimesheetSetup.ShowCostCenterinTimeSheet Then
                        If strCostCenterId.Length > 0 Then
                            objTimeSheetDtl.CostCenterId = New Guid(strCostCenterId)
                        Else
                            objTimeSheetDtl.CostCenterId = New Guid
                        End If
                    End If

                    If objTimesheetSetup.ShowWorkTypeinTimeSheet Then
                        If strWorkType.Length > 0 Then
                            objTimeSheetDtl.WorkTypeId = New Guid(strWorkType)
                        Else
                            objTimeSheetDtl.WorkTypeId = New Guid
                        End If
                    End If


                    objTimeSheetDtl.TimesheetId = objTimesheet.TimesheetId
                    ' The client must be selected: New Guid throws FormatException on an empty
                    ' value, and that is not a TSException, so the catch below does not handle it.
                    objTimeSheetDtl.ClientId = New Guid(strclientId)

                    Try
                        objTimeSheetDtl = objTimesheetDetails.Save(objTimeSheetDtl, True, True)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                    ' The row's hours come from SaveTimesheetDetailTime for row n. They go wholly
                    ' to billable or wholly to non-billable according to the saved detail's
                    ' Task.Billable, and TotalDuration holds the same amount converted back to
                    ' hours form.
                    If objTimeSheetDtl.Task.Billable Then
                        objTimeSheetDtl.BillableHours = SaveTimesheetDetailTime(n, objTimeSheetDtl)
                        objTimeSheetDtl.NonBillableHours = 0
                        objTimeSheetDtl.TotalDuration = TTS.Utilities.ConvertDecimalIntoHours(objTimeSheetDtl.BillableHours)
                    Else
                        objTimeSheetDtl.BillableHours = 0
                        objTimeSheetDtl.NonBillableHours = SaveTimesheetDetailTime(n, objTimeSheetDtl)
                        objTimeSheetDtl.TotalDuration = TTS.Utilities.ConvertDecimalIntoHours(objTimeSheetDtl.NonBillableHours)
                    End If
                    ' The work row's absence type is set to the all-zero Guid before the second
                    ' save.
                    objTimeSheetDtl.AbsenceTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                    'save it without checking.. save only time. and accounting values.. no need to check. previous record was already checked..
                    Try
                        ' A new BaseTable bound to a fresh TimesheetDetail performs the second
                        ' save of the same object, with its first flag False, to store the hours
                        ' just computed.
                        Dim objBaseTable As New BaseTable(New TTS.TimesheetDetail)
                        objBaseTable.Save(objTimeSheetDtl, False, True)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try

                ElseIf n = Grd.Rows.Count - 3 Or n = Grd.Rows.Count - 2 Then
                    ' Time-off rows take only the client and absence type from the grid. Project,
                    ' task, cost center and work type are forced to the all-zero Guid.
                    Dim objTimeSheetDtl As New TTS.TimesheetDetail
                    Dim strclientId As String = CType(Grd.Rows(n).FindControl("ddClient"), DropDownList).SelectedValue
                    Dim strAbsenceTypeId As String = CType(Grd.Rows(n).FindControl("ddTimeOff"), DropDownList).SelectedValue
                    Dim strTimesheetDetailId As String = CType(Grd.Rows(n).FindControl("LabTimesheetDetailId"), Label).Text

                    If strTimesheetDetailId.Length > 0 Then
                        objTimeSheetDtl = objTimesheetDetails.GetById(strTimesheetDetailId)
                        objTimeSheetDtl.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimeSheetDtl.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
                    Else
                        objTimeSheetDtl.StatusId = New Guid(ddTimesheetStatus.SelectedItem.Value)
                        objTimeSheetDtl.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimeSheetDtl.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
                        objTimeSheetDtl.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimeSheetDtl.BillableHours = 0
                    End If
                    objTimeSheetDtl.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)
                    objTimeSheetDtl.ClientId = New Guid(strclientId)
                    objTimeSheetDtl.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")
                    objTimeSheetDtl.TaskId = New Guid("00000000-0000-0000-0000-000000000000")
                    objTimeSheetDtl.CostCenterId = New Guid("00000000-0000-0000-0000-000000000000")
                    objTimeSheetDtl.WorkTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                    objTimeSheetDtl.TimesheetId = objTimesheet.TimesheetId
                    ' An empty time-off selection becomes New Guid instead of being parsed.
                    If strAbsenceTypeId.Length > 0 Then
                        objTimeSheetDtl.AbsenceTypeId = New Guid(strAbsenceTypeId)
                    Else
                        objTimeSheetDtl.AbsenceTypeId = New Guid
                    End If

                    Try
                        objTimeSheetDtl = objTimesheetDetails.Save(objTimeSheetDtl, True, True)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                    ' Same billable split as the work rows, using whatever Task the saved time-off
                    ' detail carries.
                    If objTimeSheetDtl.Task.Billable Then
                        objTimeSheetDtl.BillableHours = SaveTimesheetDetailTime(n, objTimeSheetDtl)
                        objTimeSheetDtl.NonBillableHours = 0
                        objTimeSheetDtl.TotalDuration = TTS.Utilities.ConvertDecimalIntoHours(objTimeSheetDtl.BillableHours)
                    Else
                        objTimeSheetDtl.BillableHours = 0
                        objTimeSheetDtl.NonBillableHours = SaveTimesheetDetailTime(n, objTimeSheetDtl)
                        objTimeSheetDtl.TotalDuration = TTS.Utilities.ConvertDecimalIntoHours(objTimeSheetDtl.NonBillableHours)
                    End If
                    'save it without checking.. save only time. and accounting values.. no need to check. previous record was already checked..
                    Try
                        Dim objBaseTable As New BaseTable(New TTS.TimesheetDetail)
                        objBaseTable.Save(objTimeSheetDtl, False, True)
                    Catch ex As TSException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replaces the selected employee's time off for one date. DeleteEmployeeTimeOffTime removes
    ''' the existing entry for that date and returns an integer, kept as OldLeave. A new one-day
    ''' record holding dcHour hours is then saved with IsTimesheet True, and the balances are
    ''' adjusted by the difference.
    ''' </summary>
    Private Sub SaveTimeOffType(ByVal strTimeOffTypeId As String, ByVal dcHour As Decimal, ByVal dtDate As Date, ByVal strDescription As String)
        Dim objEmployeeTimeOff As New EmployeeTimeOff
        Dim objEmployeeTimeOffs As New EmployeeTimeOffs
        Dim OldLeave As Integer = 0
        Try
            OldLeave = objEmployeeTimeOffs.DeleteEmployeeTimeOffTime(ddEmployee.SelectedValue, dtDate)

            ' Account, creator and time-off policy come from the session employee, while
            ' EmployeeId comes from ddEmployee.
            objEmployeeTimeOff.AccountId = Session("ses_objEmployee").AccountId
            objEmployeeTimeOff.CreatedById = Session("ses_objEmployee").EmployeeId
            objEmployeeTimeOff.DayOff = 1
            objEmployeeTimeOff.Description = strDescription
            objEmployeeTimeOff.EmployeeId = New Guid(ddEmployee.SelectedValue)
            objEmployeeTimeOff.EndDate = dtDate
            objEmployeeTimeOff.HoursOff = dcHour
            objEmployeeTimeOff.StartDate = dtDate
            objEmployeeTimeOff.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmployeeTimeOff.StatusId = New Guid("0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36")
            objEmployeeTimeOff.SubmittedDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmployeeTimeOff.TimeOffPolicyId = Session("ses_objEmployee").EmployeeTimeOffPolicyId
            objEmployeeTimeOff.TimeOffTypeId = New Guid(strTimeOffTypeId)
            objEmployeeTimeOff.IsTimesheet = True
            objEmployeeTimeOff = objEmployeeTimeOffs.Save(objEmployeeTimeOff, True, True)

            ' Balances are adjusted only after the new record has saved. If the delete or the save
            ' throws TSException, the redirect happens first and the balances are left untouched.
            UpdateEmployeeTimeOffStatus(objEmployeeTimeOff, OldLeave)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the status rows for this employee, time-off type and account. Each row gains the new
    ''' hours in Consumed and loses them from Available, then OldLeave is reversed. For example,
    ''' Consumed 10 and Available 30 with 8 new hours and OldLeave 4 becomes Consumed 14 and
    ''' Available 26. This method catches any Exception, not only TSException.
    ''' </summary>
    Private Sub UpdateEmployeeTimeOffStatus(ByVal objEmployeeTimeOff As EmployeeTimeOff, ByVal OldLeave As Integer)
        Dim objStatuss As New EmployeeTimeOffStatuss
        Dim alStatuss As New ArrayList
        Dim objstatus As TTS.EmployeeTimeOffStatus
        Try
            ' Apart from True, only the employee id, time-off type id and account id are passed as
            ' non-blank arguments; the rest are empty strings, zeros or 1/1/1900.
            alStatuss = objStatuss.GetEmployeeTimeOffStatuss(True, "", objEmployeeTimeOff.EmployeeId.ToString, objEmployeeTimeOff.TimeOffTypeId.ToString, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")
            For Each objstatus In alStatuss
                objstatus.Consumed += objEmployeeTimeOff.HoursOff
                objstatus.Available -= objEmployeeTimeOff.HoursOff
                objstatus.Consumed -= OldLeave
                objstatus.Available += OldLeave
                ' Each adjusted row is saved with the first flag False, the same form used for the
                ' second detail save.
                objStatuss.Save(objstatus, False, True)
            Next
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub


#End Region

End Class
