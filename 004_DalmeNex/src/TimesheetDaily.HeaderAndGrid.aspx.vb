' Builds the daily timesheet page: the header controls, the status and employee lists, and the
' entry grid with its per-row dropdowns. SetHeader sets button visibility and, once
' ViewState("today") holds a value, relabels the date column and calls DataGrid. DataGrid loads
' the timesheet named by ViewState("TimesheetId"), or looks one up for the selected employee and
' the startday/EndDay range, or else binds blank rows. It then calls FillGridDropdown and the
' Hide* methods, which depend on a fixed layout: detail rows, then two time-off rows, then one
' last row. Page-level fields such as dt, objTimesheetSetup, strField and strJoin are shared
' across these steps.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class TimesheetDaily
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only employees with the given role are limited to today's date: btnAdd is hidden when
    ''' labDate differs from today in the employee's own time zone. The two values are compared as
    ''' short date strings, so both must use the same culture format.
    ''' </summary>
    Private Sub SetHeader()
        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            ' FindSystemTimeZoneById throws if the stored time zone id is not known on the server.
            If labDate.Text <> TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString Then
                btnAdd.Visible = False
            End If
        End If
        ' A missing entry compares equal to Nothing, so the grid is rebuilt only after a date has
        ' been stored.
        If Not ViewState("today") = Nothing Then
            ' labDate.Text is converted to Date implicitly, using the current culture. For
            ' example, month 3, day 4 falling on a Monday gives the header "Mon 3/4".
            Grd.Columns(5).HeaderText = HeaderDate(labDate.Text)
            DataGrid()
            ' The geo script is registered after DataGrid, so the client call runs against the
            ' grid rows that were just bound.
            If objTimesheetSetup.UseGeoMap = True Then
                ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
            End If
        End If
        ' With no timesheet yet, the entry date defaults to the server's Now, not the employee's
        ' time zone.
        If ViewState("TimesheetId") Is Nothing Then
            txtTimeEntryDate.Text = Now.ToShortDateString
        End If
    End Sub
    ''' <summary>
    ''' Builds a three-letter day name plus month/day without leading zeros, whatever the culture.
    ''' Every DayOfWeek value has a case, so the result is never empty.
    ''' </summary>
    Private Function HeaderDate(dtDate As Date) As String
        Dim DayOfTheWeek As DayOfWeek = dtDate.DayOfWeek
        Dim str As String = ""
        Select Case DayOfTheWeek
            Case DayOfWeek.Monday
                str = "Mon" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Tuesday
                str = "Tue" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Wednesday
                str = "Wed" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Thursday
                str = "Thu" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Friday
                str = "Fri" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Saturday
                str = "Sat" & " " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Sunday
                str = "Sun" & " " & dtDate.Month & "/" & dtDate.Day
        End Select
        Return str
    End Function
    ''' <summary>
    ''' Looks up the page's tag controls by ID and sets their heading text. DirectCast throws if a
    ''' control is missing or has another type.
    ''' </summary>
    Private Sub LoadTag()
        Dim tagHeader As HeaderTag
        Dim tagStartTags As StartTags
        'Start tag
        tagStartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        ' Privileges are set on the start tag before any heading is assigned.
        tagStartTags.SetFilePrivileges()

        'Header tag
        tagHeader = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        tagHeader.strHeader = "Daily Timesheet"

        Dim tagFormA As FormTagA
        tagFormA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        tagFormA.strHeader = "Employee Attendance"
        Dim tagFormC As FormTagC
        tagFormC = DirectCast(Page.FindControl("tagFormC"), FormTagC)
        tagFormC.strHeader = "Employee Attendances"
    End Sub
    Private Sub FillTimesheetStatusRadioList()
        Dim objResult As New TTS.Status
        Dim arrResult As New ArrayList
        ' If GetStatus fails, the exception is kept in session for the error page.
        ' Response.Redirect(url) ends the response, so the binding below does not run.
        Try
            arrResult = TTS.Utilities.GetStatus("", True, False, "3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff")

        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddTimesheetStatus.DataSource = arrResult
        ddTimesheetStatus.DataValueField = "StatusId"
        ddTimesheetStatus.DataTextField = "Name"
        ddTimesheetStatus.DataBind()
        ' Preselects a fixed status id after binding. If that id is not in the list, the default
        ' selection stays.
        SetValuesTimesheetStatus("35dcbd01-8b93-4cfa-9039-8d38370c869a")
    End Sub
    ''' <summary>
    ''' Searches the bound items for a matching value and selects the first match. With no match,
    ''' the selection is left as it was.
    ''' </summary>
    Private Sub SetValuesTimesheetStatus(
        ByVal strTimesheetStatusId As String)
        Dim intStatus As Integer = 0
        For intStatus = 0 To ddTimesheetStatus.Items.Count - 1
            If strTimesheetStatusId = ddTimesheetStatus.Items(intStatus).Value Then
                ddTimesheetStatus.SelectedIndex = intStatus
                ddTimesheetStatus.DataBind()
                Exit For
            End If
        Next
    End Sub
    Private Sub EmployeeDropDown()
        Dim objResult As New TTS.Employee
        Dim objResults As New TTS.Employees
        Dim arrResult As New ArrayList
        Try
            ' Only the logged-in account's id is passed as a filter. All other arguments are empty
            ' strings, zero, False or a fixed placeholder date.
            arrResult = objResults.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "",
                                            Session("ses_objEmployee").AccountId.ToString(), 0, "", "", "", "", "", "", "", "", "", "",
                                            "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "",
                                            "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "",
                                            "", "", "", "", "", "", "", "", "", "")

        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
        ddEmployee.DataSource = arrResult
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"
        ' Employees holding neither role get their own entry preselected. The value is set before
        ' DataBind, so ASP.NET applies it when the items arrive and raises an exception if that
        ' employee is not among them.
        If Not Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023") And Not Session("ses_objEmployee").IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845") Then
            ddEmployee.SelectedValue = Session("ses_objEmployee").EmployeeId.ToString
        End If
        ddEmployee.DataBind()
    End Sub
    ''' <summary>
    ''' For a loaded timesheet, selects its employee in ddEmployee by matching the value. Nothing
    ''' compares equal to the id type's default, so an unsaved timesheet leaves the list alone.
    ''' </summary>
    Private Sub SetEmployeeDropdown()
        Dim i As Integer
        If objTimesheet.TimesheetId = Nothing Then
        Else
            For i = 0 To ddEmployee.Items.Count - 1
                If objTimesheet.EmployeeId.ToString = ddEmployee.Items(i).Value Then
                    ddEmployee.SelectedIndex = i
                    ddEmployee.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Chooses one of three paths: a timesheet id already in ViewState, one found by employee and
    ''' date range, or none. Each path binds Grd before the row helpers run, because those helpers
    ''' read the created rows.
    ''' </summary>
    Private Sub DataGrid()
        Dim dtTimesheet = New DataTable
        Dim dr As DataRow
        Dim dr1 As DataRow
        Dim dr2 As DataRow
        Dim dr3 As DataRow
        Dim dr4 As DataRow
        Dim dr5 As DataRow
        Dim i As Integer
        Dim str As String()

        ' A one-element array holding the timesheet id column, passed to the range lookup below.
        ReDim str(0)
        str(0) = "tblTimesheet.TimesheetId"

        Try

            If Not ViewState("TimesheetId") Is Nothing Then
                ' UpdateDatetable fills the page-level dt. The extra empty row added next becomes
                ' the grid's last row, which FillGridDropdown leaves untouched.
                UpdateDatetable(dt)
                dr = dt.NewRow
                dt.Rows.Add(dr)
                Grd.DataSource = dt
                Grd.DataBind()

                ' FreezeRow, AddDescription and FillGridDropdown work on the bound rows, so they
                ' must follow DataBind.
                FreezeRow()
                AddDescription()
                FillGridDropdown()
                btnDelete.Visible = True
                Dim dtWeekStartDate As Date = CDate(ViewState("startday"))
                Dim dtCurrdate As Date = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' Both sides are cut to whole dates via ToShortDateString and CDate, so the time
                ' of day is ignored.
                Dim status1 As Boolean = dtWeekStartDate <= CDate(dtCurrdate.ToShortDateString)

                ' For DayMonthTimesheet, date will be be in range
                Dim dtWeekStartEndDate As Date
                dtWeekStartEndDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' The timer is offered only when today, in the employee's zone, falls within
                ' startday..EndDay inclusive. For example, with a range of days 1 to 7, day 8
                ' passes the first test but fails the second. When the test fails, btnStartTimer
                ' keeps whatever visibility it already had.
                If (status1 And (CDate(dtWeekStartEndDate.ToShortDateString) <= CDate(ViewState("EndDay")))) Then
                    btnStartTimer.Visible = True
                End If
                btnSubmit.Visible = True
                btnSubmitDown.Visible = True
                btnAudit.Visible = True
                btnPrint.Visible = True
                SetValue(ViewState("TimesheetId"))
            Else
                ' Looks up an existing timesheet for the selected employee within the ViewState
                ' range, limited to the session's account.
                dtTimesheet = objTimesheets.GetTimesheetDataTable(True,
                                                                  "",
                                                                  ddEmployee.SelectedValue,
                                                                  ViewState("startday"),
                                                                  ViewState("EndDay"),
                                                                  #1/1/1900#,
                                                                  0.0,
                                                                  "", "",
                                                                  #1/1/1900#,
                                                                  #1/1/1900#, "",
                                                                  #1/1/1900#, "",
                                                                  Session("ses_objEmployee").AccountId.ToString(),
                                                                      "", "", "", str, Nothing, "")
                If dtTimesheet.Rows.Count > 0 Then
                    ' The first returned row's id is stored in ViewState, so later postbacks take
                    ' the first branch.
                    ViewState("TimesheetId") = dtTimesheet.Rows(0)("TimesheetId").ToString
                    UpdateDatetable(dt)
                    dr1 = dt.NewRow
                    dt.Rows.Add(dr1)
                    Grd.DataSource = dt
                    Grd.DataBind()

                    FreezeRow()
                    AddDescription()
                    FillGridDropdown()
                    btnDelete.Visible = True
                    Dim dtWeekStartDate As Date = CDate(ViewState("startday"))
                    Dim dtCurrdate As Date = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    Dim status1 As Boolean = dtWeekStartDate <= CDate(dtCurrdate.ToShortDateString)

                    ' For DayMonthTimesheet, date will be be in range
                    Dim dtWeekStartEndDate As Date
                    dtWeekStartEndDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    If (status1 And (CDate(dtWeekStartEndDate.ToShortDateString) <= CDate(ViewState("EndDay")))) Then
                        btnStartTimer.Visible = True
                    End If
                    btnSubmit.Visible = True
                    btnSubmitDown.Visible = True
                    btnAudit.Visible = True
                    btnPrint.Visible = True
                    SetValue(ViewState("TimesheetId"))
                Else
                    ' No timesheet exists yet. The table from this call receives the blank rows
                    ' appended below and becomes the page-level dt.
                    dt = objTimesheetDetails.GetTimesheetDetailDataTable(True, "00000000-0000-0000-0000-000000000000",
                                                                                                "00000000-0000-0000-0000-000000000000", "", "",
                                                                                                "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "",
                                                                                                #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "",
                                                                                          strField, strJoin, "", "")
                    ' Adds N blank detail rows, then three unmarked rows for the trailing layout.
                    ' For example, N = 5 gives 8 rows: indices 0–4 are detail rows, 5 and 6 are
                    ' time-off rows, and 7 is the last row.
                    For i = 1 To objTimesheetSetup.NumberOfBlankRowsinTimesheet
                        dr2 = dt.NewRow()
                        dr2("StatusName") = "Not Submitted"
                        dt.Rows.Add(dr2)
                    Next
                    dr3 = dt.NewRow
                    dt.Rows.Add(dr3)
                    dr4 = dt.NewRow
                    dt.Rows.Add(dr4)
                    dr5 = dt.NewRow
                    dt.Rows.Add(dr5)
                    Grd.DataSource = dt
                    Grd.DataBind()
                    FreezeRow()
                    AddDescription()
                    FillGridDropdown()

                    ' An unsaved timesheet can only be saved. Delete, timer, submit, unsubmit,
                    ' audit and print are hidden, while the grid and the entry date stay editable.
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
            ' When no timesheet exists, ViewState("TimesheetId") is Nothing, and the & operator
            ' turns it into an empty TimesheetId in the query string.
            btnStartTimer.Attributes("onclick") = "window.open('TimesheetStartTimer.aspx?TimesheetId=" & ViewState("TimesheetId") & "&Color=" & Session("ses_objEmployee").Color & "&EmployeeId=" & Session("ses_objEmployee").EmployeeId.ToString & "&AccountId=" & Session("ses_objEmployee").AccountId.ToString & "', '_system', 'location=yes');"
            ' Setup flags hide fields only after binding, because the row controls exist only once
            ' the rows have been created.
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
            If objTimesheetSetup.ShowTaskPercentageInTimesheet = False Then
                HideTaskPercentage()
            End If
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Runs two detail queries for the current timesheet, both sorted by ProjectID descending and
    ''' then CreationDate. The first result is padded with "Not Submitted" rows up to
    ''' NumberOfBlankRowsinTimesheet. The second is padded up to at least 2 rows. Both are merged
    ''' into dt in that order, so the first set comes first. For example, N = 5 with 3 existing rows
    ''' and an empty second result gives 5 + 2 = 7 rows, and DataGrid's extra row makes 8.
    ''' </summary>
    Private Sub UpdateDatetable(ByRef dt As DataTable)
        Dim dtExist = New DataTable
        Dim dtNewRow = New DataTable
        dtExist = objTimesheetDetails.GetTimesheetDetailDataTable(True, "",
                                                                            ViewState("TimesheetId").ToString, "", "", "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "",
                                                                            #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "",
                                                                         "", "", "", "", "", "", "", strField, strJoin, "ProjectID desc, CreationDate", "00000000-0000-0000-0000-000000000000")
        dtNewRow = objTimesheetDetails.GetTimesheetDetailDataTable(True, "",
                                                                             ViewState("TimesheetId").ToString, "", "00000000-0000-0000-0000-000000000000",
                                                                             "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "",
                                                                                #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", strField, strJoin, "ProjectID desc, CreationDate", "")
        Dim dr As DataRow
        Dim dr1 As DataRow
        Dim i As Integer
        ' If the existing rows already reach N, no padding is added.
        If dtExist.Rows.Count < objTimesheetSetup.NumberOfBlankRowsinTimesheet Then
            For i = 1 To objTimesheetSetup.NumberOfBlankRowsinTimesheet - dtExist.Rows.Count
                dr = dtExist.NewRow()
                dr("StatusName") = "Not Submitted"
                dtExist.Rows.Add(dr)
            Next
        End If

        ' The second set always supplies at least the two rows that sit just before the grid's
        ' last row.
        If dtNewRow.Rows.Count < 2 Then
            For i = 1 To 2 - dtNewRow.Rows.Count
                dr1 = dtNewRow.NewRow()
                dr1("StatusName") = "Not Submitted"
                dtNewRow.Rows.Add(dr1)
            Next
        End If
        dt.Merge(dtExist)
        dt.Merge(dtNewRow)
    End Sub
    ''' <summary>
    ''' Count - 4 stops before the last three rows, so only detail rows are touched. With 8 rows,
    ''' indices 0–4 are changed. Fewer than 4 rows means the loop does not run.
    ''' </summary>
    Private Sub HideClockStartEnd()
        Dim i As Integer
        For i = 0 To Grd.Rows.Count - 4
            DirectCast(Grd.Rows(i).FindControl("txtDay1In"), TextBox).Visible = False
            DirectCast(Grd.Rows(i).FindControl("txtDay1Out"), TextBox).Visible = False

        Next
    End Sub
    ''' <summary>
    ''' This loop runs to Count - 2, so the two time-off rows are included and only the last row is
    ''' skipped. Every row in that range must contain txtDescription1, or setting Visible on Nothing
    ''' throws.
    ''' </summary>
    Private Sub HideDescriptioninWeekView()
        Dim i As Integer
        For i = 0 To Grd.Rows.Count - 2
            DirectCast(Grd.Rows(i).FindControl("txtDescription1"), TextBox).Visible = False

        Next
    End Sub
    ''' <summary>
    ''' The same detail-row range as HideClockStartEnd: every row except the last three.
    ''' </summary>
    Private Sub HideTaskPercentage()
        Dim i As Integer
        For i = 0 To Grd.Rows.Count - 4
            DirectCast(Grd.Rows(i).FindControl("txtDay1Per"), TextBox).Visible = False

        Next
    End Sub
    ''' <summary>
    ''' The same detail-row range. The client list in the two time-off rows stays visible.
    ''' </summary>
    Private Sub HideClientName()
        Dim i As Integer
        For i = 0 To Grd.Rows.Count - 4
            DirectCast(Grd.Rows(i).FindControl("ddClient"), DropDownList).Visible = False

        Next
    End Sub
    ''' <summary>
    ''' The same detail-row range as the other Hide* loops.
    ''' </summary>
    Private Sub HideWorkTypeName()
        Dim i As Integer
        For i = 0 To Grd.Rows.Count - 4
            DirectCast(Grd.Rows(i).FindControl("ddWorkType"), DropDownList).Visible = False

        Next
    End Sub
    ''' <summary>
    ''' The same detail-row range as the other Hide* loops.
    ''' </summary>
    Private Sub HideCostCenterName()
        Dim i As Integer
        For i = 0 To Grd.Rows.Count - 4
            DirectCast(Grd.Rows(i).FindControl("ddCostCenter"), DropDownList).Visible = False

        Next
    End Sub
    ''' <summary>
    ''' Columns 0, 3 and 4 are hidden first and shown again only when their setup flag is on and at
    ''' least one row is processed. Each detail row fills its client, project and task lists as a
    ''' chain: each FillDropdown result becomes the parent value for the next list.
    ''' </summary>
    Private Sub FillGridDropdown()
        Dim strClientID As String = ""
        Dim i As Integer
        Grd.Columns(0).Visible = False
        Grd.Columns(3).Visible = False
        Grd.Columns(4).Visible = False
        For i = 0 To Grd.Rows.Count - 1
            If i < Grd.Rows.Count - 3 Then
                Dim objTimesheetDetail = New TTS.TimesheetDetail
                ' A saved row has a non-empty TimesheetDetailId data key, and its stored detail
                ' supplies both the parent ids and the selected values. A blank row starts from a
                ' fresh TimesheetDetail.
                If Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0 Then
                    objTimesheetDetail = objTimesheetDetails.GetById(Grd.DataKeys(i)("TimesheetDetailId").ToString)
                End If
                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    Grd.Columns(0).Visible = True
                End If
                ' IIf evaluates both branches, so the objTimesheetDetail properties are read even
                ' for blank rows.
                strClientID = FillDropdown("ddClient", "LabClientId", i, "", CStr(IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ClientId.ToString, "")))
                ' For a blank row, the parent is the value returned by the client fill, and the
                ' result then becomes the parent for the task fill below.
                strClientID = FillDropdown("ddProject", "LabProjectId", i, CStr(IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ClientId.ToString, strClientID)), CStr(IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ProjectId.ToString, "")))
                FillDropdown("ddTask", "LabTaskId", i, CStr(IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ProjectId.ToString, strClientID)), CStr(IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.TaskId.ToString, "")))
                If objTimesheetSetup.ShowCostCenterinTimeSheet = True Then
                    Grd.Columns(3).Visible = True
                    FillDropdown("ddCostCenter", "LabCostCenterId", i, "", CStr(IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.CostCenterId.ToString, "")))
                End If
                If objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then
                    Grd.Columns(4).Visible = True
                    FillDropdown("ddWorkType", "LabWorkTypeId", i, "", CStr(IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.WorkTypeId.ToString, "")))
                End If

            ElseIf i = Grd.Rows.Count - 3 Or i = Grd.Rows.Count - 2 Then

                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    Grd.Columns(0).Visible = True
                End If
                strClientID = FillDropdown("ddClient", "LabClientId", i, "", "")
                FillDropdown("ddTimeOff", "LabAbsenceTypeId", i, "", "")
            End If
        Next
    End Sub
End Class
