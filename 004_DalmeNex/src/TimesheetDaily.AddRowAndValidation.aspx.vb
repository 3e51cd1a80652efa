' Adds a row to a one-day timesheet grid, checks grid entries before saving, and fills the status,
' absence-type and employee-attendance controls. btnAddRow_Click first finds the timesheet id,
' from ViewState or by looking up the selected employee's period. It then saves an empty detail,
' rebuilds the page-level table dt with one extra row, rebinds Grd and re-runs the row setup
' helpers. The validation functions read the controls in Grd directly and treat the mask text
' "__:__" as an empty entry. They stop short of the trailing grid rows, and the last row is read
' as the total. ViewState keys "TimesheetId", "startday" and "EndDay" carry the current timesheet
' and period between postbacks.
Imports System.Data
Imports System.Data.SqlClient
Imports TTS
Imports System.Collections.Generic
Imports System.Web.UI.HtmlControls
Imports AjaxControlToolkit
Imports System.Web.Services
Imports System.Web.Script.Services

Imports System.Linq

Imports System.Security.Cryptography
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Takes one of three paths: a timesheet id already in ViewState, an id found by lookup, or no
    ''' timesheet at all. Only the first two save a new detail record and show the submit, audit and
    ''' print buttons.
    ''' </summary>
    Private Sub btnAddRow_Click(sender As Object, e As ImageClickEventArgs) Handles btnAddRow.Click

        Dim dtdat As New DataTable
        Dim arrfields(0) As String
        ' Limits the lookup to the TimesheetId column, since only the id is read from the result.
        arrfields(0) = "tblTimesheet.TimesheetId"
        Try
            If Not ViewState("TimesheetId") Is Nothing Then
                ' Saves the empty detail before UpdateDatetable(dt) and the rebind run, so the
                ' stored timesheet holds the new row when the grid is rebuilt.
                AddTimesheetDetail(CType(ViewState("TimesheetId"), String))
                UpdateDatetable(dt)
                ' Appends one blank DataRow to dt so the grid shows an extra line for input.
                Dim drNewRow As DataRow = dt.NewRow()

                dt.Rows.Add(drNewRow)
                Grd.DataSource = dt
                Grd.DataBind()
                ' DataBind recreates every grid row's controls, so freezing, descriptions and
                ' dropdown contents are applied again after each bind.
                FreezeRow()

                AddDescription()
                FillGridDropdown()
                btnDelete.Visible = True
                ' The timer button appears only when today, in the employee's time zone, falls
                ' between startday and EndDay inclusive. The short-date string is converted back
                ' to a Date for the comparison. And evaluates both sides.
                If CType(ViewState("startday"), Date) <= TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString And TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString <= CType(ViewState("EndDay"), Date) Then
                    btnStartTimer.Visible = True
                End If
                btnSubmit.Visible = True
                btnSubmitDown.Visible = True
                btnAudit.Visible = True
                btnPrint.Visible = True
                SetValue(CType(ViewState("TimesheetId"), String))

            Else
                ' Searches for a timesheet for the selected employee, the period in ViewState and
                ' the session account, returning only the id field.
                dtdat = objTimesheets.GetTimesheetDataTable(True, "", ddEmployee.SelectedValue, CType(ViewState("startday"), Date), CType(ViewState("EndDay"), Date), #1/1/1900#, Nothing, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", arrfields, Nothing, "")
                If dtdat.Rows.Count > 0 Then
                    ' Stores the first match, so later clicks take the ViewState branch and skip
                    ' this lookup.
                    ViewState("TimesheetId") = dtdat.Rows(0)("TimesheetId").ToString
                    AddTimesheetDetail(CType(ViewState("TimesheetId"), String))
                    UpdateDatetable(dt)
                    Dim drNewRow As DataRow = dt.NewRow()

                    dt.Rows.Add(drNewRow)
                    Grd.DataSource = dt
                    Grd.DataBind()
                    FreezeRow()

                    AddDescription()
                    FillGridDropdown()
                    btnDelete.Visible = True
                    If CType(ViewState("startday"), Date) <= TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString And TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString <= CType(ViewState("EndDay"), Date) Then
                        btnStartTimer.Visible = True
                    End If
                    btnSubmit.Visible = True
                    btnSubmitDown.Visible = True
                    btnAudit.Visible = True
                    btnPrint.Visible = True
                    SetValue(CType(ViewState("TimesheetId"), String))

                Else

                    ' With no timesheet, reloads dt from the detail query (using strField and
                    ' strJoin) and pads it with rows instead of saving anything.
                    dt = objTimesheetDetails.GetTimesheetDetailDataTable(True, "", "00000000-0000-0000-0000-000000000000", "", "", "", "", "", Nothing, Nothing, Nothing, Nothing, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", "")

                    ' Runs Grd.Rows.Count - 2 times, and three more rows are added below. For
                    ' example, a 5-row grid gets 3 "Not Submitted" rows plus 3 blank ones, so it
                    ' rebinds with 6 rows: one more than before.
                    For i As Integer = 1 To Grd.Rows.Count - 2
                        Dim drNewRow As DataRow = dt.NewRow()
                        drNewRow("StatusName") = "Not Submitted"
                        dt.Rows.Add(drNewRow)
                    Next
                    Dim drNewRow1 As DataRow = dt.NewRow()
                    dt.Rows.Add(drNewRow1)

                    Dim drNewRow2 As DataRow = dt.NewRow()
                    dt.Rows.Add(drNewRow2)

                    Dim drNewRow3 As DataRow = dt.NewRow()
                    dt.Rows.Add(drNewRow3)

                    Grd.DataSource = dt
                    Grd.DataBind()
                    FreezeRow()

                    AddDescription()
                    FillGridDropdown()
                    ' With nothing saved yet, only Save is offered, and the grid and the entry
                    ' date stay editable.
                    btnDelete.Visible = False
                    btnStartTimer.Visible = False
                    btnSubmit.Visible = False
                    btnSubmitDown.Visible = False
                    btnUnSubmit.Visible = False
                    btnUnSubmitDown.Visible = False
                    btnSave.Visible = True
                    btnSaveDown.Visible = True
                    Grd.Enabled = True
                    btnAudit.Visible = False
                    txtTimeEntryDate.Enabled = True
                    btnPrint.Visible = False
                End If
            End If

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' Any other failure is kept in the session for ErrorPage.aspx to show.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a detail record with Guid.Empty for every lookup id, no hours, a fixed status id, and
    ''' creation and status-change times in the employee's time zone. It then stores the record
    ''' through objTimesheetDetails.Save.
    ''' </summary>
    Private Sub AddTimesheetDetail(strTimesheetId As String)
        Dim objTimesheetDetail As TTS.TimesheetDetail
        Try
            objTimesheetDetail = New TTS.TimesheetDetail
            objTimesheetDetail.AbsenceTypeId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.AccountId = Session("ses_objEmployee").AccountId
            objTimesheetDetail.BillableHours = Nothing
            objTimesheetDetail.ClientId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.CostCenterId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.CreatedById = Session("ses_objEmployee").EmployeeId
            objTimesheetDetail.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheetDetail.NonBillableHours = Nothing
            objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheetDetail.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
            objTimesheetDetail.ProjectId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetail.TaskId = New Guid("00000000-0000-0000-0000-000000000000")
            ' New Guid throws FormatException on a malformed id string. The catch below then
            ' redirects to the error page.
            objTimesheetDetail.TimesheetId = New Guid(strTimesheetId)
            objTimesheetDetail.TotalDuration = Nothing
            objTimesheetDetail.WorkTypeId = New Guid("00000000-0000-0000-0000-000000000000")
            objTimesheetDetails.Save(objTimesheetDetail, False, True)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Moves startday by the difference between the two weekday numbers. For example, with a Monday
    ''' start (1) and a Thursday argument (4) it returns startday + 3. A Sunday argument (0) gives
    ''' startday - 1.
    ''' </summary>
    Private Function GetDatebyWeekDay(dtDateCopy As DateTime) As DateTime
        Dim dtDateReturn As Date
        dtDateReturn = CType(ViewState("startday"), Date)
        Dim days As Integer = CInt(dtDateCopy.DayOfWeek()) - CInt(dtDateReturn.DayOfWeek())
        dtDateReturn = dtDateReturn.AddDays(days)
        Return dtDateReturn
    End Function

    Public Function SaveGridValidation() As Boolean
        ' Checks rows 0 to Count - 3. A 5-row grid checks rows 0 to 2, and with two rows or fewer
        ' the loop never runs, so the result is False.
        For i As Integer = 0 To Grd.Rows.Count - 3
            Dim txtDay1Hours As TextBox = (CType(Grd.Rows(i).FindControl("txtDay1Hours"), TextBox))
            If txtDay1Hours.Text <> "__:__" Then
                ' Returns True at the first row whose day-1 hours differ from the empty mask.
                Return True
            End If

        Next
        Return False
    End Function

    'If only single row is changed then call this function
    Public Function SaveGridValidation(row As Integer) As Boolean
        ' The caller must pass an existing row index, or Grd.Rows raises
        ' ArgumentOutOfRangeException.
        Dim txtDay1Hours As TextBox = (CType(Grd.Rows(row).FindControl("txtDay1Hours"), TextBox))
        If txtDay1Hours.Text <> "__:__" Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Checks rows 0 to Count - 4 and keeps going after a failure, so every failing row shows its
    ''' warning label before False is returned.
    ''' </summary>
    Public Function SaveGridValues() As Boolean
        Dim bSaveStatus As Boolean = True
        For i As Integer = 0 To Grd.Rows.Count - 4
            ' Reset for each row, so the limit of 100 applies to the one percentage box per row,
            ' not to a sum across rows.
            Dim intTotalPercentage As Integer = 0
            Dim txtDay1Per As TextBox = (CType(Grd.Rows(i).FindControl("txtDay1Per"), TextBox))
            ' In VB, comparing a string to Nothing is the same as comparing it to "", so blank
            ' boxes are skipped. Non-numeric text makes CInt throw.
            If txtDay1Per.Text <> Nothing Then
                intTotalPercentage = intTotalPercentage + CInt(txtDay1Per.Text.ToString())
            End If


            If intTotalPercentage > 100 Then
                Dim lblWarning As Label = CType(Grd.Rows(i).FindControl("lblWarning"), Label)
                lblWarning.Visible = True
                bSaveStatus = False
            End If


            Dim ddlTask As DropDownList = CType(Grd.Rows(i).FindControl("ddProject"), DropDownList)
            If ddlTask IsNot Nothing Then

                Dim bValidate As Boolean = True
                ' This loop covers only day 1, the only hours column on the daily grid.
                For colcount As Integer = 1 To 1
                    Dim txtDayHours As TextBox = (CType(Grd.Rows(i).FindControl("txtDay" + colcount.ToString() + "Hours"), TextBox))

                    If txtDayHours.Text.ToString() <> "__:__" Then

                        bValidate = False

                    End If

                Next
                ' A SelectedIndex of -1 means nothing is chosen. The label is shown only when
                ' hours were typed for the row.
                If Not bValidate AndAlso ddlTask.SelectedIndex = -1 Then
                    Dim lblTask As Label = CType(Grd.Rows(i).FindControl("labddProject"), Label)
                    lblTask.Visible = True
                    bSaveStatus = False
                End If

            End If

            ' The same hours-without-selection rule as above, applied to the ddTask dropdown and
            ' its labddTask label.
            Dim ddlAbsence As DropDownList = CType(Grd.Rows(i).FindControl("ddTask"), DropDownList)
            If ddlAbsence IsNot Nothing Then
                Dim bValidate As Boolean = True
                For colcount As Integer = 1 To 1
                    Dim txtDayHours As TextBox = (CType(Grd.Rows(i).FindControl("txtDay" + colcount.ToString() + "Hours"), TextBox))

                    If txtDayHours.Text.ToString() <> "__:__" Then

                        bValidate = False

                    End If

                Next
                If Not bValidate AndAlso ddlAbsence.SelectedIndex = -1 Then
                    Dim lblTask As Label = CType(Grd.Rows(i).FindControl("labddTask"), Label)
                    lblTask.Visible = True
                    bSaveStatus = False
                End If

            End If

        Next

        Return bSaveStatus
    End Function

    ''' <summary>
    ''' Checks the limits in objWorkingDayType against the grid: per-day hours for each entry row,
    ''' per-period hours for the last row, and per-day percentages when the setup enables them.
    ''' Messages are collected into one alert.
    ''' </summary>
    Public Function SaveGridValuesUsingWorkingDayType() As Boolean
        Dim bSaveStatus As Boolean = True
        Dim strErr As String = ""
        For i As Integer = 0 To Grd.Rows.Count - 4
            Dim txtDay1Hours As TextBox = (CType(Grd.Rows(i).FindControl("txtDay1Hours"), TextBox))

            If txtDay1Hours.Text <> "__:__" Then
                ' A numeric limit compared to Nothing is compared to 0, so a limit of zero skips
                ' its check.
                If objWorkingDayType.MinimumHoursPerDay <> Nothing Then

                    ' Only the hour part before the colon is compared. "07:45" fails a minimum of
                    ' 8 because 7 < 8. "08:59" passes a maximum of 8 because 8 is not greater than
                    ' 8.
                    If (CType(txtDay1Hours.Text.Split(":")(0), Integer) < objWorkingDayType.MinimumHoursPerDay) Then
                        ' In VB, "\n" is the two characters backslash and n. Inside the generated
                        ' JavaScript string they become a newline in the alert.
                        strErr = strErr + "Minimum Hours should be " + objWorkingDayType.MinimumHoursPerDay.ToString() + "\n"
                        bSaveStatus = False

                    Else
                    End If
                End If


                If (objWorkingDayType.MaximumHoursPerDay <> Nothing) Then


                    If CType(txtDay1Hours.Text.Split(":")(0), Integer) > objWorkingDayType.MaximumHoursPerDay Then
                        strErr = strErr + "Maximum Hours should be " + objWorkingDayType.MaximumHoursPerDay.ToString() + "\n"
                        bSaveStatus = False
                    Else

                    End If
                End If


            End If
        Next

        strErr = strErr + "\n"

        ' The last grid row's day-1 box is read as the total hours for the period.
        Dim txtTotalHours As TextBox = (CType(Grd.Rows(Grd.Rows.Count - 1).FindControl("txtDay1Hours"), TextBox))
        ' An empty mask or "00:00" total skips the per-period checks.
        If txtTotalHours.Text <> "__:__" And txtTotalHours.Text <> "00:00" Then
            If objWorkingDayType.MinimumHoursPerPeriod <> Nothing Then

                If CType(txtTotalHours.Text.Split(":")(0), Integer) < objWorkingDayType.MinimumHoursPerPeriod Then
                    strErr = strErr + "Total Minimum Hours should be " + objWorkingDayType.MinimumHoursPerPeriod.ToString() + "\n"
                    bSaveStatus = False
                Else

                End If
            End If

            If objWorkingDayType.MaximumHoursPerPeriod <> Nothing Then

                If CType(txtTotalHours.Text.Split(":")(0), Integer) > objWorkingDayType.MaximumHoursPerPeriod Then
                    strErr = strErr + "Total Maximum Hours should be " + objWorkingDayType.MaximumHoursPerPeriod.ToString() + "\n"
                    bSaveStatus = False
                Else

                End If
            End If
        End If

        strErr = strErr + "\n"

        ' Percentage limits are checked only when the timesheet setup shows task percentages.
        If objTimesheetSetup.ShowTaskPercentageInTimesheet = True Then
            For i As Integer = 0 To Grd.Rows.Count - 4
                Dim txtDay1Per As TextBox = (CType(Grd.Rows(i).FindControl("txtDay1Per"), TextBox))
                If txtDay1Per.Text <> "" Then
                    If objWorkingDayType.MinimumPercentagePerDay <> Nothing Then
                        ' The minimum check converts the whole text, while the maximum check
                        ' converts the part before any colon. For plain integers both give the
                        ' same value.
                        If CType(txtDay1Per.Text, Integer) < objWorkingDayType.MinimumPercentagePerDay Then
                            strErr = strErr + "Minimum Percentage should be " + objWorkingDayType.MinimumPercentagePerDay.ToString() + "\n"
                            bSaveStatus = False
                        End If
                    End If

                    If objWorkingDayType.MaximumPercentagePerDay <> Nothing Then
                        If CType(txtDay1Per.Text.Split(":")(0), Integer) > objWorkingDayType.MaximumPercentagePerDay Then
                            strErr = strErr + "Maximum Percentage should be " + objWorkingDayType.MaximumPercentagePerDay.ToString() + "\n"
                            bSaveStatus = False
                        End If
                    End If
                End If

            Next
        End If

        If Not bSaveStatus Then
            ' The alert is registered under the key "Hello", and ScriptManager emits a script
            ' block with the same type and key only once per response.
            System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "Hello", "alert('" + strErr + "');", True)
        End If

        Return bSaveStatus

    End Function

#Region "Radio List Status"

    Private Sub btnWeeklyView_Click(sender As Object, e As EventArgs) Handles btnWeeklyView.Click
        ' Sends the user to the weekly timesheet page.
        Response.Redirect("Timesheet.aspx")
    End Sub


    ''' <summary>
    ''' Loads statuses through Utilities.GetStatus, with bSetStatusEnabeDisable passed through, and
    ''' binds them to radStatus by StatusId and Name.
    ''' </summary>
    Private Sub FillStatusRadioList()
        Dim objStatus As New TTS.Status
        Dim arrStatus As New ArrayList
        Try
            arrStatus = Utilities.GetStatus("", True, bSetStatusEnabeDisable, "")
        Catch ex As Exception
            ' Response.Redirect ends the request, so the binding below does not run after a
            ' failure.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        radStatus.DataSource = arrStatus
        radStatus.DataValueField = "StatusId"
        radStatus.DataTextField = "Name"
        ' A SelectedValue set before DataBind is held and applied during the bind. DataBind throws
        ' if that id is not among the loaded statuses.
        radStatus.SelectedValue = "ac0122d5-3eb2-4d37-adc4-ec6210805968"
        radStatus.DataBind()

    End Sub

    ''' <summary>
    ''' Selects the first item whose value equals the id. If none matches, the current selection is
    ''' left unchanged.
    ''' </summary>
    Private Sub SetValuesStatus(strStatusId As String)
        Dim i As Integer = 0
        For i = 0 To radStatus.Items.Count - 1
            If (strStatusId = radStatus.Items(i).Value) Then
                radStatus.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub



#End Region


#Region "Radio List Absence Type"
    ''' <summary>
    ''' Loads all absence types and binds them by AbsenceTypeId and Name, with a fixed id
    ''' preselected. As with radStatus, that id must be in the list when DataBind runs.
    ''' </summary>
    Private Sub AbsenceTypeDropDown()
        Dim objAbsenceType As New AbsenceType()
        Dim objAbsenceTypes As New AbsenceTypes()
        Dim arrAbsenceTypes As New ArrayList()
        Try
            arrAbsenceTypes = objAbsenceTypes.GetAbsenceTypes(True, "", 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddAbsenceType.DataSource = arrAbsenceTypes
        ddAbsenceType.DataValueField = "AbsenceTypeId"
        ddAbsenceType.DataTextField = "Name"
        ddAbsenceType.SelectedValue = "63beb4c0-89db-4ca2-a94d-a52a7f010c06"
        ddAbsenceType.DataBind()

    End Sub

    Private Sub SetAbsenceTypeDropdown()
        ' Runs only when an attendance record with an id has been loaded into
        ' objEmployeeAttendance.
        If objEmployeeAttendance.EmployeeAttendanceId <> Nothing Then
            For i As Integer = 0 To ddAbsenceType.Items.Count - 1
                If (objEmployeeAttendance.AbsenceTypeId.ToString() = ddAbsenceType.Items(i).Value) Then
                    ddAbsenceType.SelectedIndex = i
                    ddAbsenceType.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub


#End Region

#Region "Employee Attendance"

    ''' <summary>
    ''' Loads the selected employee's attendance for the date in labDate. Location data comes from
    ''' the last row, and the Add button is shown or hidden from the result and the user's role.
    ''' </summary>
    Private Sub DataGridEmployeeAttendance()
        Try
            ' CDate throws if labDate does not hold a valid date. The catch then redirects to the
            ' error page.
            dtEmployeeAttendance = objEmployeeAttendances.GetEmployeeAttendanceDataTable(True, "", ddEmployee.SelectedValue, CDate(labDate.Text), #1/1/1900#, #1/1/1900#, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", strFieldEmployeeAttendance, strJoinEmployeeAttendance)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        grdEmployeeAttendance.DataSource = dtEmployeeAttendance
        grdEmployeeAttendance.DataBind()
        If dtEmployeeAttendance.Rows.Count > 0 Then
            If Not (dtEmployeeAttendance.Rows(dtEmployeeAttendance.Rows.Count - 1)("Latitude") = "") Then
                CType(grdEmployeeAttendance.Rows(grdEmployeeAttendance.Rows.Count - 1).FindControl("HPAttendance"), HyperLink).Enabled = True
                ' The link opens MapView.aspx with "latitude$longitude" in the cord query value.
                ' For example, 12.5 and 77.6 give cord=12.5$77.6.
                CType(grdEmployeeAttendance.Rows(grdEmployeeAttendance.Rows.Count - 1).FindControl("HPAttendance"), HyperLink).NavigateUrl = String.Format("javascript:window.open('MapView.aspx?cord={0}','GeoMap','width=500,height=500')", dtEmployeeAttendance.Rows(dtEmployeeAttendance.Rows.Count - 1)("Latitude") + "$" + dtEmployeeAttendance.Rows(dtEmployeeAttendance.Rows.Count - 1)("Longitude"))
                HFAttendance.Value = dtEmployeeAttendance.Rows(dtEmployeeAttendance.Rows.Count - 1)("Latitude") + "$" + dtEmployeeAttendance.Rows(dtEmployeeAttendance.Rows.Count - 1)("Longitude")
            End If

            If Not (dtEmployeeAttendance.Rows(dtEmployeeAttendance.Rows.Count - 1)("GeoLocation") = "") Then
                ' Adds the place name as a third "$" part, as in "12.5$77.6$Office".
                HFAttendance.Value += "$" + dtEmployeeAttendance.Rows(dtEmployeeAttendance.Rows.Count - 1)("GeoLocation")
            End If
        End If

        If Grd.Rows.Count > 0 Then
            If objTimesheetSetup.UseGeoMap = False Then
                ' Column 3 is hidden when the geo map is turned off. This check runs only when Grd
                ' has rows.
                grdEmployeeAttendance.Columns(3).Visible = False
            End If
        End If
        ' Adding is offered only when no attendance entry exists for the date.
        If grdEmployeeAttendance.Rows.Count < 1 Then
            btnAdd.Visible = True
        Else
            btnAdd.Visible = False
        End If
        ' Users with this role id can add attendance only on today's date in their own time zone.
        ' The date is compared as short-date text.
        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            If (labDate.Text <> TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) Then
                btnAdd.Visible = False
            End If
        End If

    End Sub

    Private Sub grdEmployeeAttendance_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdEmployeeAttendance.PageIndexChanging
        ' Moves to the requested page and rebinds from BindGrid, then clears the edit form and the
        ' search box so they don't apply to the new page.
        grdEmployeeAttendance.PageIndex = e.NewPageIndex
        grdEmployeeAttendance.DataSource = BindGrid()
        grdEmployeeAttendance.DataBind()
        ClearValue(True, "")
        txtSearch.Text = ""
    End Sub

    Private Sub grdEmployeeAttendance_SelectedIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles grdEmployeeAttendance.SelectedIndexChanging
        ' Loads the chosen record through its data key, shows the upAddIn panel and keeps the id
        ' in ViewState for later postbacks.
        SetValueEmployeeAttendance(grdEmployeeAttendance.DataKeys(e.NewSelectedIndex).Value.ToString())
        upAddIn.Visible = True
        ViewState("IDExprEmployeeAttendance") = grdEmployeeAttendance.DataKeys(e.NewSelectedIndex).Value.ToString()
        txtSearch.Text = ""
    End Sub
#End Region


End Class
