Imports TTS
Partial Public Class TimesheetStartTimer
    Inherits System.Web.UI.Page

    Dim GeneralPreferences As GeneralPreferences = New GeneralPreferences
    Dim GeneralPreferencess As GeneralPreferencess = New GeneralPreferencess

    Dim objTimesheet As New TTS.Timesheet
    Dim objTimesheets As New Timesheets
    Dim objTimesheetDetails As New TimesheetDetails
    Dim objTimesheetDetailTimes As New TimesheetDetailTimes

    Public strTimesheetId As String = ""
    Private strEmployeeId As String = ""
    Public strColor As String = ""
    Private strAccountId As String = ""

    ''' <summary>
    ''' Runs on every request in a fixed order: session check, timesheet id check, timesheet lookup,
    ''' account match, then the header. Controls and the timer are set up only on the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect with its default arguments ends the response, so nothing below runs
        ' for a visitor who has no employee in session.
        If Session("ses_objEmployee") Is Nothing Then Response.Redirect("Login.aspx")

        strTimesheetId = Request.QueryString("TimesheetId")

        ' VB's = treats a Nothing string and "" as equal, so a missing TimesheetId and an empty
        ' one both stop the page here.
        If (strTimesheetId = Nothing) Then
            Response.Write("You must save Timesheet before using Timer.")
            Response.[End]()
        End If

        ' The session item is typed Object, so EmployeeId, AccountId and Timezone.TimeZoneValue
        ' are resolved late at run time. A missing member fails only when the line runs.
        strEmployeeId = Session("ses_objEmployee").EmployeeId.ToString

        strColor = Request.QueryString("Color")
        strAccountId = Session("ses_objEmployee").AccountId.ToString

        Try
            ' Any lookup failure stores the exception in session for ErrorPage.aspx and redirects
            ' there.
            objTimesheet = objTimesheets.GetById(strTimesheetId)

        Catch ex As Exception

            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' The loaded timesheet must belong to the signed-in employee's account. New Guid throws
        ' FormatException if the session AccountId is not a Guid string.
        If objTimesheet.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If

        ' This runs on postbacks too, so the header text is set on every request.
        LoadTag()


        If Not IsPostBack Then

            txtDate.Text = Date.Now.ToShortDateString()

            ' The order matters. ProjectDropDown reads the client that DataBind just selected, and
            ' ProjectTaskDropDown reads the project that ProjectDropDown selected.
            ClientDropDown()
            ProjectDropDown()
            ProjectTaskDropDown()

            ' These counters and the "Initial" marker live in view state across postbacks. This
            ' code-behind only sets their starting values.
            ViewState("Timer") = "Initial"
            ViewState("intSec1") = 0
            ViewState("intSec") = 0

            ViewState("intMin1") = 0
            ViewState("intMin") = 0


            ViewState("inHour1") = 0
            ViewState("inHour") = 0

            ' On first load only Start is usable. btnPausingTheTimer is switched through Disabled
            ' rather than Enabled, the way an HTML server control is.
            btnStartTimer.Enabled = True
            btnPausingTheTimer.Disabled = True
            btnEndTimer.Enabled = False

            ' Queues the client function AssigningGeoCoordinates to run once the page has loaded.
            ' This happens on the first request only.
            ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)


        End If

    End Sub
    ''' <summary>
    ''' DirectCast throws InvalidCastException if the control with id "tagFormA" is some other type.
    ''' If no such control exists, setting strHeader throws NullReferenceException.
    ''' </summary>
    Private Sub LoadTag()

        Dim tag As FormTagA = DirectCast(Page.FindControl("tagFormA"), FormTagA)
        tag.strHeader = "Timer"

    End Sub
    ''' <summary>
    ''' Binds the clients of the employee's account, using ClientId as the value and ClientName as
    ''' the text. strAccountId is the only argument taken from page state; the rest are fixed empty
    ''' strings, zeros and #1/1/1900# dates.
    ''' </summary>
    Private Sub ClientDropDown()

        Dim objClients As New Clients
        Dim objClientss As New ArrayList

        objClientss = objClients.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", strAccountId, "", "", "", "")

        ddClients.DataSource = objClientss
        ddClients.DataValueField = "ClientId"
        ddClients.DataTextField = "ClientName"
        ddClients.DataBind()

    End Sub
    ''' <summary>
    ''' Filters projects by the selected client and the account. With no clients, ddProjects is not
    ''' rebound and keeps whatever items it already had.
    ''' </summary>
    Private Sub ProjectDropDown()

        If (ddClients.Items.Count > 0) Then

            Dim objProjects As New Projects
            Dim objProjectss As New ArrayList

            objProjectss = objProjects.GetProjects(True, "", 0, "", ddClients.SelectedItem.Value, "",
                    "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "",
                    strAccountId, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")

            ddProjects.DataSource = objProjectss
            ddProjects.DataValueField = "ProjectId"
            ddProjects.DataTextField = "ProjectName"
            ddProjects.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' Filters tasks by the selected project and the account. With no projects, ddTasks keeps its
    ''' current items.
    ''' </summary>
    Private Sub ProjectTaskDropDown()

        If (ddProjects.Items.Count > 0) Then

            Dim objTasks As New Tasks
            Dim objTaskss As New ArrayList

            objTaskss = objTasks.GetTasks(True, "", 0, ddProjects.SelectedItem.Value, "", "", "", "",
                                          "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False,
                                          False, False, False, 0, 0, 0, "", "", 0, "", 0, #1/1/1900#,
                                          #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", strAccountId,
                                          "", "", "", "", "", "", "", "", "", "", "", "", "", "")

            ddTasks.DataSource = objTaskss
            ddTasks.DataValueField = "TaskId"
            ddTasks.DataTextField = "TaskName"
            ddTasks.DataBind()

        End If

    End Sub
    ''' <summary>
    ''' Projects are rebuilt before tasks because the task list depends on the project that is newly
    ''' selected after the rebind.
    ''' </summary>
    Private Sub ddClients_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddClients.SelectedIndexChanged
        ProjectDropDown()
        ProjectTaskDropDown()
    End Sub
    Private Sub ddProjects_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddProjects.SelectedIndexChanged
        ProjectTaskDropDown()
    End Sub
    ''' <summary>
    ''' Finishing the timer stamps the end time and locks every button and dropdown so the selection
    ''' cannot change. It then copies the displayed elapsed time into txtTotalTime before Save reads
    ''' it.
    ''' </summary>
    Private Sub btnEndTimer_Click(sender As Object, e As EventArgs) Handles btnEndTimer.Click


        ScriptManager.RegisterStartupScript(Me, GetType(Page), "EndTimerFunction", "EndTimerFunction();", True)
        ' Uses the server clock in 24-hour form, for example "14:05:09". Save later puts today's
        ' short date in front of it.
        txtEndTime.Text = DateTime.Now.ToString("HH:mm:ss")

        btnStartTimer.Enabled = False
        btnPausingTheTimer.Disabled = True
        btnEndTimer.Enabled = False

        ddClients.Enabled = False
        ddProjects.Enabled = False
        ddTasks.Enabled = False

        ' Save splits this text on ':' and uses only the first two parts. "01:30:45" becomes hours
        ' "01" and minutes "30", and the seconds are dropped.
        txtTotalTime.Text = DateTimer.Text

        Save()


    End Sub
    ''' <summary>
    ''' Finds detail rows of this timesheet for the chosen client, project and task, then takes one
    ''' of three paths. If entries already exist on txtDate, the time is added to each of them. If a
    ''' detail exists with no entry on that date, one entry is created. If no detail exists, a
    ''' detail and its first entry are created.
    ''' </summary>
    Private Sub Save()

        Dim objTimesheetDetailss As New ArrayList

        Try

            objTimesheetDetailss = objTimesheetDetails.GetTimesheetDetails(True, "", strTimesheetId, ddClients.SelectedValue, ddProjects.SelectedValue, ddTasks.SelectedValue,
                                                                           "", "", 0,
                                                                           0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", strAccountId, "", "", "", "", "", "", "", "", "", "")

            ' An empty result sends control to the Else branch, which creates both a new detail
            ' and its entry.
            If (objTimesheetDetailss.Count > 0) Then

                For Each objTimesheetDetail As TTS.TimesheetDetail In objTimesheetDetailss

                    ' A detail whose StatusId equals this fixed Guid gets no time. If every
                    ' matching detail has it, the timer run saves nothing.
                    If (objTimesheetDetail.StatusId.ToString() <> "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36") Then

                        Dim objTimesheetDetailTimess As New ArrayList

                        ' Entries are filtered by detail id and by the date in txtDate. CDate
                        ' parses with the current culture and throws on text it cannot read, which
                        ' sends the user to the error page.
                        objTimesheetDetailTimess = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString(), 0, "", "", CDate(txtDate.Text), "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", strAccountId, "", "", "", "", "", "", True, "", 0, 0)

                        If (objTimesheetDetailTimess.Count > 0) Then

                            For Each objTimesheetDetailTime As TimesheetDetailTime In objTimesheetDetailTimess

                                ' TimeIn and TimeOut join today's server date, a space and the
                                ' time text from the page.
                                objTimesheetDetailTime.TimeIn = (Date.Now().ToShortDateString() + " " + txtStartTime.Text)

                                objTimesheetDetailTime.TimeOut = (Date.Now().ToShortDateString() + " " + txtEndTime.Text)


                                ' HF1 is split on '$' into latitude, longitude and location text.
                                ' A non-empty value with fewer than three parts throws
                                ' IndexOutOfRangeException, which is caught below.
                                If (HF1.Value <> "") Then

                                    objTimesheetDetailTime.Latitude = HF1.Value.Split("$"c)(0)
                                    objTimesheetDetailTime.Longitude = HF1.Value.Split("$"c)(1)
                                    objTimesheetDetailTime.GeoLocation = HF1.Value.Split("$"c)(2)

                                End If

                                objTimesheetDetailTime.TimesheetDate = txtDate.Text


                                Dim arrTime As String() = txtTotalTime.Text.Split(":"c)

                                ' Adds this run to the time already on the entry. "01:30:45"
                                ' becomes "01.30", which is passed to ConvertHoursIntoDecimal,
                                ' added to TimeHours, and turned back into Duration by
                                ' ConvertDecimalIntoHours.
                                objTimesheetDetailTime.Duration = Utilities.ConvertDecimalIntoHours(objTimesheetDetailTime.TimeHours + Utilities.ConvertHoursIntoDecimal(arrTime(0) + "." + arrTime(1)))


                                ' TimeHours is recomputed from the new Duration, so the two fields
                                ' come from the same value.
                                objTimesheetDetailTime.TimeHours = Utilities.ConvertHoursIntoDecimal(objTimesheetDetailTime.Duration)

                                ' Each save also recalculates the whole timesheet total. The
                                ' detail total is then refreshed once for each entry in the loop.
                                SaveTimesheetDetailTime(objTimesheetDetailTime)

                                UpdateTotalHoursOfTimesheetDetail(objTimesheetDetail)

                            Next

                        Else

                            Dim objTimesheetDetailTime As New TimesheetDetailTime

                            objTimesheetDetailTime.AccountId = New Guid(strAccountId)
                            objTimesheetDetailTime.CreatedById = New Guid(strEmployeeId)
                            ' FindSystemTimeZoneById throws TimeZoneNotFoundException when the
                            ' employee's TimeZoneValue is not a zone id known to the server.
                            objTimesheetDetailTime.CreationDate = TimeZoneInfo.ConvertTime(Date.Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            objTimesheetDetailTime.Description = ""
                            objTimesheetDetailTime.PersentageCompleted = 0
                            objTimesheetDetailTime.StatusChangeDate = TimeZoneInfo.ConvertTime(Date.Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            ' Every new time entry in this page gets this same fixed status Guid.
                            objTimesheetDetailTime.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")

                            objTimesheetDetailTime.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId

                            objTimesheetDetailTime.TimeIn = (Date.Now().ToShortDateString() + " " + txtStartTime.Text)

                            objTimesheetDetailTime.TimeOut = (Date.Now().ToShortDateString() + " " + txtEndTime.Text)

                            objTimesheetDetailTime.TimesheetDate = txtDate.Text

                            If (HF1.Value <> "") Then
                                objTimesheetDetailTime.Latitude = HF1.Value.Split("$"c)(0)
                                objTimesheetDetailTime.Longitude = HF1.Value.Split("$"c)(1)
                                objTimesheetDetailTime.GeoLocation = HF1.Value.Split("$"c)(2)
                            End If


                            Dim arrTime As String() = txtTotalTime.Text.Split(":"c)

                            ' A new entry's Duration is simply the "hh.mm" text of this run.
                            ' Nothing is added to it.
                            objTimesheetDetailTime.Duration = arrTime(0) + "." + arrTime(1)


                            objTimesheetDetailTime.TimeHours = Utilities.ConvertHoursIntoDecimal(objTimesheetDetailTime.Duration)

                            SaveTimesheetDetailTime(objTimesheetDetailTime)

                            UpdateTotalHoursOfTimesheetDetail(objTimesheetDetail)
                        End If
                    End If

                Next

            Else

                ' Split once here so that both the new detail and its entry use the same hours and
                ' minutes.
                Dim arrTime As String() = txtTotalTime.Text.Split(":"c)

                Dim objTimesheetDetail As New TTS.TimesheetDetail

                ' The absence type, work type and cost center are left as empty Guids.
                objTimesheetDetail.AbsenceTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                objTimesheetDetail.WorkTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                objTimesheetDetail.CostCenterId = New Guid("00000000-0000-0000-0000-000000000000")
                objTimesheetDetail.AccountId = New Guid(strAccountId)
                ' If a dropdown is empty, SelectedValue is "" and New Guid throws FormatException.
                ' Save's Catch then redirects to the error page.
                objTimesheetDetail.ClientId = New Guid(ddClients.SelectedValue)
                objTimesheetDetail.ProjectId = New Guid(ddProjects.SelectedValue)
                objTimesheetDetail.TaskId = New Guid(ddTasks.SelectedValue)

                ' The task's Billable flag picks which bucket gets the hours, and the other bucket
                ' is set to 0.
                If objTimesheetDetail.Task().Billable Then
                    objTimesheetDetail.TotalDuration = arrTime(0) + "." + arrTime(1)
                    objTimesheetDetail.BillableHours = Utilities.ConvertHoursIntoDecimal(objTimesheetDetail.TotalDuration)
                    objTimesheetDetail.NonBillableHours = 0

                Else
                    objTimesheetDetail.TotalDuration = arrTime(0) + "." + arrTime(1)
                    objTimesheetDetail.BillableHours = 0
                    objTimesheetDetail.NonBillableHours = Utilities.ConvertHoursIntoDecimal(objTimesheetDetail.TotalDuration)
                End If


                objTimesheetDetail.CreatedById = New Guid(strEmployeeId)
                objTimesheetDetail.CreationDate = TimeZoneInfo.ConvertTime(Date.Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Date.Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' New detail rows always get this fixed status Guid.
                objTimesheetDetail.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")

                objTimesheetDetail.TimesheetId = New Guid(strTimesheetId)

                ' The saved detail is returned because the new entry needs its TimesheetDetailId.
                ' Its totals are recalculated inside that call before the entry exists and again
                ' at the end of this branch.
                objTimesheetDetail = SaveTimesheetDetail(objTimesheetDetail)

                Dim objTimesheetDetailTime As New TimesheetDetailTime

                objTimesheetDetailTime.AccountId = New Guid(strAccountId)
                objTimesheetDetailTime.CreatedById = New Guid(strEmployeeId)
                objTimesheetDetailTime.CreationDate = TimeZoneInfo.ConvertTime(Date.Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetailTime.Description = ""
                objTimesheetDetailTime.PersentageCompleted = 0
                objTimesheetDetailTime.StatusChangeDate = TimeZoneInfo.ConvertTime(Date.Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetailTime.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")

                objTimesheetDetailTime.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId

                objTimesheetDetailTime.TimeIn = (Date.Now().ToShortDateString() + " " + txtStartTime.Text)

                objTimesheetDetailTime.TimeOut = (Date.Now().ToShortDateString() + " " + txtEndTime.Text)

                If (HF1.Value <> "") Then

                    objTimesheetDetailTime.Latitude = HF1.Value.Split("$"c)(0)
                    objTimesheetDetailTime.Longitude = HF1.Value.Split("$"c)(1)
                    objTimesheetDetailTime.GeoLocation = HF1.Value.Split("$"c)(2)

                End If

                objTimesheetDetailTime.TimesheetDate = txtDate.Text

                objTimesheetDetailTime.Duration = arrTime(0) + "." + arrTime(1)

                objTimesheetDetailTime.TimeHours = Utilities.ConvertHoursIntoDecimal(objTimesheetDetailTime.Duration)

                SaveTimesheetDetailTime(objTimesheetDetailTime)

                UpdateTotalHoursOfTimesheetDetail(objTimesheetDetail)

            End If

        Catch ex As Exception
            ' Parsing, index and data errors from anywhere in Save end up here.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Saves the detail, then recomputes its hour totals from its entries before returning the
    ''' saved object.
    ''' </summary>
    Private Function SaveTimesheetDetail(ByVal objTimesheetDetail As TTS.TimesheetDetail) As TTS.TimesheetDetail

        Try

            objTimesheetDetail = objTimesheetDetails.Save(objTimesheetDetail, True, True)

            UpdateTotalHoursOfTimesheetDetail(objTimesheetDetail)

        Catch ex As Exception

            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

        Return objTimesheetDetail

    End Function
    ''' <summary>
    ''' Adds up TimeHours over all entries of the detail, with no date filter and an empty account
    ''' argument. The sum goes into BillableHours or NonBillableHours according to the task, and the
    ''' other one is set to 0. Only TSException is caught here; other errors reach the caller's
    ''' Catch.
    ''' </summary>
    Private Sub UpdateTotalHoursOfTimesheetDetail(ByRef objTimesheetDetail As TTS.TimesheetDetail)

        Dim objTimesheetDetailTimes As New TimesheetDetailTimes
        Dim objTimesheetDetailTimess As New ArrayList

        objTimesheetDetailTimess = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString(), 0, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", True, "", 0, 0)

        ' For example, entries of 1.5 and 0.25 give 1.75. TotalDuration is that sum passed through
        ' ConvertDecimalIntoHours.
        Dim totalHours As Decimal = 0

        For Each objTimesheetDetailTime As TimesheetDetailTime In objTimesheetDetailTimess

            totalHours += objTimesheetDetailTime.TimeHours

        Next

        If objTimesheetDetail.Task().Billable Then

            objTimesheetDetail.BillableHours = totalHours
            objTimesheetDetail.NonBillableHours = 0
            objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(totalHours)

        Else

            objTimesheetDetail.BillableHours = 0
            objTimesheetDetail.NonBillableHours = totalHours
            objTimesheetDetail.TotalDuration = Utilities.ConvertDecimalIntoHours(totalHours)

        End If

        Try

            objTimesheetDetails.Save(objTimesheetDetail, True, True)

        Catch ex As TSException

            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

    End Sub
    ''' <summary>
    ''' Saves the entry and then refreshes the timesheet total. In Save, this runs before the detail
    ''' total is refreshed.
    ''' </summary>
    Private Sub SaveTimesheetDetailTime(ByVal objTimesheetDetailTime As TimesheetDetailTime)

        Try

            objTimesheetDetailTimes.Save(objTimesheetDetailTime, False, True)

            UpdateTotalHoursOfTimesheet()

        Catch ex As Exception

            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

    End Sub
    ''' <summary>
    ''' Recomputes the loaded timesheet's total from every entry of every one of its details,
    ''' whatever the detail's client, project, task or status. The result is written back to
    ''' objTimesheet.
    ''' </summary>
    Private Sub UpdateTotalHoursOfTimesheet()

        Dim objTimesheetDetailss As New ArrayList
        Dim objTimesheetDetailTimess As New ArrayList
        objTimesheetDetailss = objTimesheetDetails.GetTimesheetDetails(True, "", objTimesheet.TimesheetId.ToString(), "", "", "", "",
                                                                           "", 0,
                                                                           0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", "", "", "", "")


        ' A VB Decimal local starts at 0, so the running sum begins at zero without an explicit
        ' assignment.
        Dim totalHours As Decimal

        For Each objTimesheetDetail As TTS.TimesheetDetail In objTimesheetDetailss

            objTimesheetDetailTimess = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString(), 0, "", "", #1/1/1900#, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString(), "", "", "", "", "", "", True, "", 0, 0)

            For Each objTimesheetDetailTime As TimesheetDetailTime In objTimesheetDetailTimess
                totalHours += objTimesheetDetailTime.TimeHours

            Next

        Next

        objTimesheet.TotalHours = totalHours
        objTimesheet.TotalDuration = Utilities.ConvertDecimalIntoHours(totalHours)

        Try
            ' objTimesheet is replaced with the saved object, so later recalculations in the same
            ' request work on the stored version.
            objTimesheet = objTimesheets.Save(objTimesheet, True, True)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

    End Sub

End Class
