' Binds the timesheet grid and the controls around it for one employee and one period on a Web
' Forms page. DataGrid drives the flow. It reloads a timesheet whose id is already in ViewState,
' or looks one up by employee and period and stores its id, or builds an unsaved grid of blank
' rows. It then sets button visibility and hides columns and cell controls according to setup
' flags and working days. UpdateDatetable fills the shared table dt that Grd is bound to, and the
' hide helpers walk Grd.Rows, so they only work after DataGrid has bound the grid. The signed-in
' employee object in Session supplies the account, employee id, time zone and color used by the
' queries, and caught exceptions are stored in Session before a redirect to ErrorPage.aspx.
Imports TTS
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Security.Cryptography
Imports TTS.Utilities
Imports LumenWorks.Framework.IO.Csv
Imports Microsoft.Reporting.WebForms
Imports System.ServiceModel


Partial Public Class Timesheet
    Inherits System.Web.UI.Page

    '#Region "Methods"

    Private Function HeaderDate(ByVal dtDate As DateTime) As String
        ' Builds a label of a three-letter weekday, then month and day with no zero padding. A
        ' Tuesday with Month 3 and Day 5 gives "Tue 3/5". These prefixes are the same "Mon" to
        ' "Sun" values that the column loop in DataGrid reads from header text.
        Dim strHeaderDate As String = ""
        Select Case dtDate.DayOfWeek
            Case DayOfWeek.Monday
                strHeaderDate = "Mon " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Tuesday
                strHeaderDate = "Tue " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Wednesday
                strHeaderDate = "Wed " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Thursday
                strHeaderDate = "Thu " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Friday
                strHeaderDate = "Fri " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Saturday
                strHeaderDate = "Sat " & dtDate.Month & "/" & dtDate.Day
            Case DayOfWeek.Sunday
                strHeaderDate = "Sun " & dtDate.Month & "/" & dtDate.Day
        End Select
        Return strHeaderDate
    End Function

    ''' <summary>
    ''' Finds the page's StartTags and HeaderTag controls by id and casts them with DirectCast. A
    ''' missing control or a control of another type therefore throws here, before privileges are
    ''' applied or the header text is set.
    ''' </summary>
    Private Sub LoadTag()

        Dim ctlStartTags As StartTags = DirectCast(Page.FindControl("tagStartTags"), StartTags)
        ctlStartTags.SetFilePrivileges()

        Dim ctlHeader As HeaderTag = DirectCast(Page.FindControl("tagHeader"), HeaderTag)
        ctlHeader.strHeader = "Timesheet"

    End Sub

    Private Sub FillTimesheetStatusRadioList()


        ' Loads the statuses with a fixed GUID filter and binds them by StatusId and Name, then
        ' preselects a second fixed status id. On failure, Response.Redirect ends the request, so
        ' the binding below does not run with the empty list.
        Dim objStatus As New TTS.Status
        Dim objStatuses As New ArrayList

        Try
            objStatuses = TTS.Utilities.GetStatus("", True, False, "3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff")

        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddTimesheetStatus.DataSource = objStatuses

        ddTimesheetStatus.DataValueField = "StatusId"
        ddTimesheetStatus.DataTextField = "Name"
        ddTimesheetStatus.DataBind()
        ' Must follow DataBind, because SetValuesTimesheetStatus searches the bound Items and
        ' finds nothing before binding.
        SetValuesTimesheetStatus("35dcbd01-8b93-4cfa-9039-8d38370c869a")
    End Sub

    ''' <summary>
    ''' Linear scan for the first item whose Value equals the id. That item becomes selected and the
    ''' loop stops. With no match, the current selection is left unchanged.
    ''' </summary>
    Private Sub SetValuesTimesheetStatus(ByVal strTimesheetStatusId As String)
        Dim i As Integer = 0
        For i = 0 To ddTimesheetStatus.Items.Count - 1
            If strTimesheetStatusId = ddTimesheetStatus.Items(i).Value Then
                ddTimesheetStatus.SelectedIndex = i
                ddTimesheetStatus.DataBind()
                Exit For
            End If
        Next
    End Sub

    Private Sub EmployeeDropDown()

        Dim objEmployee As New Employee
        Dim objEmployees As New Employees
        Dim objEmployeeArrayList As New ArrayList

        Try
            ' Apart from the AccountId of the session employee, every argument is a fixed literal,
            ' so the list holds the employees returned for the signed-in user's account.
            objEmployeeArrayList = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", Session("ses_objEmployee").AccountId.ToString, 0, "", "", "", "", "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")

        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try

        ddEmployee.DataSource = objEmployeeArrayList
        ddEmployee.DataValueField = "EmployeeId"
        ddEmployee.DataTextField = "FullName"

        ' Makes the signed-in employee the default choice. SetEmployeeDropdown can later replace
        ' it with the timesheet's own employee.
        ddEmployee.SelectedValue = Session("ses_objEmployee").EmployeeId.ToString
        ddEmployee.DataBind()


    End Sub

    Private Sub SetEmployeeDropdown()
        Dim i As Integer
        ' Acts only when objTimesheet carries an id. It selects the item matching that timesheet's
        ' EmployeeId, and with no matching item the selection stays as it was.
        If (objTimesheet.TimesheetId <> Nothing) Then
            For i = 0 To ddEmployee.Items.Count - 1
                If (objTimesheet.EmployeeId.ToString = ddEmployee.Items(i).Value) Then
                    ddEmployee.SelectedIndex = i
                    ddEmployee.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Has three paths: reload the TimesheetId already in ViewState, look one up and store its id,
    ''' or show an unsaved blank grid. Every path binds Grd from dt and then runs the setup-flag and
    ''' working-day rules below.
    ''' </summary>
    Private Sub DataGrid()

        Dim dtRecords As New DataTable
        Dim strSortFields(0) As String
        ' Single sort key, so Rows(0) of the lookup result is picked by TimesheetId order.
        strSortFields(0) = "tblTimesheet.TimesheetId"


        Try

            ' A stored id means a timesheet was found on an earlier request, so the lookup is
            ' skipped.
            If Not ViewState("TimesheetId") Is Nothing Then

                'update datatable dt
                UpdateDatetable(dt)

                Dim drRow As DataRow
                drRow = dt.NewRow()
                ' Appends one empty row after the merged task and overhead rows.
                dt.Rows.Add(drRow)

                Grd.DataSource = dt
                Grd.DataBind()
                ' Hides the delete buttons on the second- and third-to-last rows. With 5 task rows
                ' and 2 overhead rows plus the appended row, Count is 8, so rows 6 and 5 (the two
                ' overhead rows) lose their delete buttons and row 7 keeps its button.
                CType(Grd.Rows(Grd.Rows.Count - 2).FindControl("imgItemDel"), ImageButton).Visible = False
                CType(Grd.Rows(Grd.Rows.Count - 3).FindControl("imgItemDel"), ImageButton).Visible = False

                FreezeRow()

                AddDescription()
                FillGridDropdown()

                btnCopy.Visible = True
                btnDelete.Visible = True
                Dim dtDateEntry As Date = CType(ViewState("startday"), DateTime)
                Dim dtToday As Date
                ' Today is taken in the time zone stored on the session employee, so the timer
                ' window follows the employee's calendar rather than the server clock.
                dtToday = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                Dim bStartOnOrBeforeToday As Boolean = (dtDateEntry <= dtToday.ToShortDateString)

                Dim dtTodayCompare As DateTime
                dtTodayCompare = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                ' Start Timer is turned on only when startday ≤ today ≤ EndDay, compared as dates
                ' without time of day. A Monday to Sunday period viewed on Wednesday shows it.
                ' This branch never hides the button.
                If bStartOnOrBeforeToday And (dtTodayCompare.ToShortDateString <= CType(ViewState("EndDay"), Date)) Then
                    btnStartTimer.Visible = True
                End If
                btnSubmit.Visible = True
                btnSubmitDown.Visible = True
                btnAudit.Visible = True
                btnPrint.Visible = True

                SetValue(ViewState("TimesheetId"))

            Else

                ' Filters by the selected employee, the ViewState startday and EndDay, and the
                ' session AccountId. The remaining arguments are fixed literals.
                dtRecords = objTimesheets.GetTimesheetDataTable(True, "", ddEmployee.SelectedValue, CType(ViewState("startday"), DateTime), CType(ViewState("EndDay"), DateTime), #1/1/1900#, 0, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", strSortFields, Nothing, "")

                If dtRecords.Rows.Count > 0 Then

                    ' Storing the id makes later requests take the reload branch above.
                    ViewState("TimesheetId") = dtRecords.Rows(0)("TimesheetId").ToString

                    'update datatable dt
                    UpdateDatetable(dt)

                    Dim drRow As DataRow
                    drRow = dt.NewRow()

                    dt.Rows.Add(drRow)

                    Grd.DataSource = dt
                    Grd.DataBind()
                    ' Same last-three-row rule as the reload branch.
                    CType(Grd.Rows(Grd.Rows.Count - 2).FindControl("imgItemDel"), ImageButton).Visible = False
                    CType(Grd.Rows(Grd.Rows.Count - 3).FindControl("imgItemDel"), ImageButton).Visible = False

                    FreezeRow()

                    AddDescription()
                    FillGridDropdown()

                    btnCopy.Visible = True
                    btnDelete.Visible = True

                    Dim dtDateEntry As Date = CType(ViewState("startday"), DateTime)

                    Dim dtToday As Date
                    dtToday = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    Dim bStartOnOrBeforeToday As Boolean = (dtDateEntry <= dtToday.ToShortDateString)

                    Dim dtTodayCompare As DateTime
                    dtTodayCompare = System.TimeZoneInfo.ConvertTime(Now, System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                    If bStartOnOrBeforeToday And (dtTodayCompare.ToShortDateString <= CType(ViewState("EndDay"), Date)) Then
                        btnStartTimer.Visible = True
                    End If

                    btnSubmit.Visible = True
                    btnSubmitDown.Visible = True
                    btnAudit.Visible = True
                    btnPrint.Visible = True

                    SetValue(ViewState("TimesheetId"))

                Else
                    ' No timesheet exists for this employee and period, so dt is replaced by a
                    ' freshly fetched detail table that gives the column layout for the blank rows
                    ' added next.
                    dt = objTimesheetDetails.GetTimesheetDetailDataTable(True, "00000000-0000-0000-0000-000000000000", "00000000-0000-0000-0000-000000000000", "", "", "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", strField, strJoin, "", "")

                    ' Adds NumberOfBlankRowsinTimesheet rows marked Not Submitted, then three
                    ' unmarked rows. With a setting of 5 the grid has 8 rows, and the delete
                    ' buttons on rows 5 and 6 are hidden below. With a setting of 0 the loop adds
                    ' nothing and the grid still has the three rows that the Count-2 and Count-3
                    ' lookups need.
                    For i As Integer = 1 To objTimesheetSetup.NumberOfBlankRowsinTimesheet

                        Dim drRow As DataRow
                        drRow = dt.NewRow()
                        drRow("StatusName") = "Not Submitted"
                        dt.Rows.Add(drRow)

                    Next

                    Dim drRowLast1 As DataRow
                    drRowLast1 = dt.NewRow()
                    dt.Rows.Add(drRowLast1)

                    Dim drRowLast2 As DataRow
                    drRowLast2 = dt.NewRow()
                    dt.Rows.Add(drRowLast2)

                    Dim drRowLast3 As DataRow
                    drRowLast3 = dt.NewRow()
                    dt.Rows.Add(drRowLast3)


                    Grd.DataSource = dt
                    Grd.DataBind()

                    CType(Grd.Rows(Grd.Rows.Count - 2).FindControl("imgItemDel"), ImageButton).Visible = False

                    CType(Grd.Rows(Grd.Rows.Count - 3).FindControl("imgItemDel"), ImageButton).Visible = False

                    FreezeRow()

                    AddDescription()

                    FillGridDropdown()

                    ' An unsaved sheet can be saved and copied, with the grid, description, entry
                    ' date and copy-date controls enabled. Submit, unsubmit, timer, audit, print
                    ' and delete stay hidden until a timesheet exists.
                    btnCopy.Visible = True
                    btnDelete.Visible = False
                    btnStartTimer.Visible = False
                    btnSubmit.Visible = False
                    btnSubmitDown.Visible = False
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


            ' Client-side window.open of TimesheetStartTimer.aspx, with the timesheet id, color,
            ' employee id and account id in the query string. Chr(39) supplies the single quotes
            ' around each JavaScript argument.
            btnStartTimer.Attributes.Add("onclick", "window.open(" & Chr(39) & "TimesheetStartTimer.aspx?TimesheetId=" & ViewState("TimesheetId") & "&Color=" & Session("ses_objEmployee").Color & "&EmployeeId=" & Session("ses_objEmployee").EmployeeId.ToString & "&AccountId=" & Session("ses_objEmployee").AccountId.ToString & Chr(39) & ", " & Chr(39) & "_system" & Chr(39) & ", " & Chr(39) & "location=yes" & Chr(39) & ");")

            ' These checks run after binding because the hide helpers walk Grd.Rows. Each False
            ' flag removes its feature, and ShowCopyTimesheetButton can override the btnCopy
            ' visibility set on every path above.
            If Not objTimesheetSetup.ShowClockStartEnd Then
                HideClockStartEnd()
            End If
            If Not objTimesheetSetup.ShowClientinTimesheet Then
                HideClientName()
            End If
            If Not objTimesheetSetup.ShowDescriptioninWeekView Then
                HideDescriptioninWeekView()
            End If
            If Not objTimesheetSetup.ShowWorkTypeinTimeSheet Then
                HideWorkTypeName()
            End If
            If Not objTimesheetSetup.ShowCostCenterinTimeSheet Then
                HideCostCenterName()
            End If
            If Not objTimesheetSetup.ShowCopyTimesheetButton Then
                btnCopy.Visible = False
            End If
            If Not objTimesheetSetup.ShowTaskPercentageInTimesheet Then
                HideTaskPercentage()
            End If

            '' hide day columns
            Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
                ' Only this period type id keeps columns 12 to 18. Under any other id they are
                ' hidden, and the hide helpers likewise touch the Day8 to Day14 controls only
                ' under this same id.
                Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd"
                Case Else
                    For i As Integer = 12 To 18
                        Grd.Columns(i).Visible = False
                    Next
            End Select

            ' Hides each day column from index 5 to columnLimit whose header starts with a weekday
            ' that the working-day type marks as non-working. For example, a header "Sat 3/9" with
            ' WorkingDaySaturday False is hidden. Other prefixes are left alone, and a header
            ' shorter than three characters makes Substring throw, which lands in the Catch below.
            For i As Integer = 5 To columnLimit
                Dim strDayAbbreviation As String = Grd.Columns(i).HeaderText.Substring(0, 3)
                Select Case strDayAbbreviation
                    Case "Mon"
                        If Not objWorkingDayType.WorkingDayMonday Then
                            Grd.Columns(i).Visible = False
                        End If
                    Case "Tue"
                        If Not objWorkingDayType.WorkingDayTuesday Then
                            Grd.Columns(i).Visible = False

                        End If
                    Case "Wed"
                        If Not objWorkingDayType.WorkingDayWednesday Then
                            Grd.Columns(i).Visible = False

                        End If
                    Case "Thu"
                        If Not objWorkingDayType.WorkingDayThursday Then
                            Grd.Columns(i).Visible = False

                        End If
                    Case "Fri"
                        If Not objWorkingDayType.WorkingDayFriday Then
                            Grd.Columns(i).Visible = False

                        End If
                    Case "Sat"
                        If Not objWorkingDayType.WorkingDaySaturday Then
                            Grd.Columns(i).Visible = False

                        End If
                    Case "Sun"
                        If Not objWorkingDayType.WorkingDaySunday Then
                            Grd.Columns(i).Visible = False

                        End If
                End Select
            Next


        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Merges two detail queries for the ViewState TimesheetId and the session account into the
    ''' caller's table, each sorted by ProjectID desc, then CreationDate. The two queries differ in
    ''' which argument carries the fixed GUID literal. ViewState("TimesheetId") must already be set,
    ''' because ToString on Nothing throws.
    ''' </summary>
    Private Sub UpdateDatetable(ByRef dt As DataTable)

        Dim dtTask As New DataTable
        Dim dtOverhead As New DataTable

        'take out the old datatable 
        dtTask = objTimesheetDetails.GetTimesheetDetailDataTable(True, "", ViewState("TimesheetId").ToString, "", "", "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", strField, strJoin, "ProjectID desc, CreationDate", "00000000-0000-0000-0000-000000000000")
        dtOverhead = objTimesheetDetails.GetTimesheetDetailDataTable(True, "", ViewState("TimesheetId").ToString, "", "00000000-0000-0000-0000-000000000000", "", "", "", 0, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", strField, strJoin, "ProjectID desc, CreationDate", "")

        ' Pads the task rows up to NumberOfBlankRowsinTimesheet. With a setting of 5 and 3 saved
        ' rows, 2 blank Not Submitted rows are added. With 6 saved rows, nothing is added and no
        ' saved row is dropped.
        If dtTask.Rows.Count < objTimesheetSetup.NumberOfBlankRowsinTimesheet Then

            For i As Integer = 1 To (objTimesheetSetup.NumberOfBlankRowsinTimesheet - (dtTask.Rows.Count))

                Dim drRow3 As DataRow
                drRow3 = dtTask.NewRow()
                drRow3("StatusName") = "Not Submitted"
                dtTask.Rows.Add(drRow3)

            Next

        End If

        ' Pads the overhead rows to at least two in the same way. Together with the row DataGrid
        ' appends, the bound grid then has at least three rows for its Count-2 and Count-3
        ' lookups.
        If dtOverhead.Rows.Count < 2 Then

            For i As Integer = 1 To (2 - (dtOverhead.Rows.Count))

                Dim drRow4 As DataRow
                drRow4 = dtOverhead.NewRow()
                drRow4("StatusName") = "Not Submitted"
                dtOverhead.Rows.Add(drRow4)

            Next
        End If

        ' The order of these two merges places task rows above overhead rows in the grid.
        dt.Merge(dtTask)
        dt.Merge(dtOverhead)

    End Sub

    Private Sub HideClockStartEnd()
        ' Stops before the last three rows. With 5 blank rows plus the 3 extra ones (8 rows), it
        ' covers rows 0 to 4, which are exactly the editable rows. Each control is cast directly,
        ' so every row in range must contain these ids.
        For i As Integer = 0 To Grd.Rows.Count - 4
            CType(Grd.Rows(i).FindControl("txtDay1In"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay2In"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay3In"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay4In"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay5In"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay6In"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay7In"), TextBox).Visible = False
            ' The Day8 to Day14 In and Out boxes are looked up only under the period type id that
            ' keeps grid columns 12 to 18.
            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                CType(Grd.Rows(i).FindControl("txtDay8In"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay9In"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay10In"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay11In"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay12In"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay13In"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay14In"), TextBox).Visible = False
            End If
            CType(Grd.Rows(i).FindControl("txtDay1Out"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay2Out"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay3Out"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay4Out"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay5Out"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay6Out"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay7Out"), TextBox).Visible = False
            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                CType(Grd.Rows(i).FindControl("txtDay8Out"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay9Out"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay10Out"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay11Out"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay12Out"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay13Out"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay14Out"), TextBox).Visible = False
            End If

        Next

    End Sub

    Private Sub HideDescriptioninWeekView()
        ' Unlike HideClockStartEnd, this loop stops only before the last row, so it also reaches
        ' the two rows above it. With 8 rows it covers rows 0 to 6.
        For i As Integer = 0 To Grd.Rows.Count - 2
            CType(Grd.Rows(i).FindControl("txtDescription1"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDescription2"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDescription3"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDescription4"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDescription5"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDescription6"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDescription7"), TextBox).Visible = False
            ' Same period-type rule as HideClockStartEnd for the description boxes of days 8 to
            ' 14.
            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                CType(Grd.Rows(i).FindControl("txtDescription8"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDescription9"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDescription10"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDescription11"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDescription12"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDescription13"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDescription14"), TextBox).Visible = False
            End If

        Next

    End Sub


End Class
