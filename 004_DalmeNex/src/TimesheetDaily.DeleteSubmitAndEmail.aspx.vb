' Moves a timesheet and the records under it to a new status for the signed-in employee, and
' queues approval-pending emails. Deleting gives the timesheet, then each of its detail rows, then
' each time entry under every detail, the Deleted status, saving each record with its own call.
' Submitting gives the timesheet and every non-approved detail row the Submitted status and calls
' SaveTimesheetDetailApproval for each such detail. Both paths read the account, employee id and
' time zone from the session employee object and stamp each change with the current time in that
' zone. Any failed fetch or save stores the exception in the session and redirects to the error
' page.
Imports MigraDocCore.DocumentObjectModel

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

#Region " Delete Records "

    ''' <summary>
    ''' Marks records as deleted by setting StatusId to the Deleted Guid along with a new modifier
    ''' and timestamps. Records are handled in order: the header first, then for each detail its
    ''' time entries are fetched, the detail is saved, and then its time entries are saved.
    ''' </summary>
    Private Sub DeleteRecords(ByVal strTimesheetId As String)

        Dim objTimesheet As New TTS.Timesheet
        Dim aryTimesheetDetailReturn As New ArrayList
        Dim aryTimesheetDetailTimeReturn As ArrayList

        Dim objTimesheetDetailReturn As TTS.TimesheetDetail
        Dim objTimesheetDetailTimeReturn As TTS.TimesheetDetailTime

        Try

            ' The details are fetched by timesheet id, with the session account id passed in the
            ' same call, and the header is read by that id. Both reads share one Try, so if either
            ' fails the request redirects before any status changes.
            aryTimesheetDetailReturn = objTimesheetDetails.GetTimesheetDetails(True,
                                                                               "",
                                                                               strTimesheetId,
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               0,
                                                                               0,
                                                                               0,
                                                                               0,
                                                                               "",
                                                                               Nothing,
                                                                               Nothing,
                                                                               "",
                                                                               Nothing,
                                                                               "",
                                                                               Session("ses_objEmployee").AccountId.ToString(),
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "",
                                                                               "")

            objTimesheet = CType(objTimesheets.GetById(strTimesheetId), TTS.Timesheet)


        Catch ex As Exception

            'log me
            Session("ses_objException") = ex
            ' Response.Redirect with only a URL ends the response by aborting the request thread,
            ' so the code after this Catch never runs on a timesheet that was only partly loaded.
            Response.Redirect("ErrorPage.aspx")


        End Try


        ' The header is saved before any detail. If a later save fails, the header and any details
        ' already processed keep the Deleted status, because nothing here undoes earlier saves.
        With objTimesheet
            .StatusId = New System.Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")  'Deleted
            ' Now is the server's local clock, and ConvertTime shifts it into the employee's zone.
            ' For example, a server at UTC reading 22:00 becomes 08:00 the next day for an
            ' employee at UTC+10. Each call reads Now again, so StatusChangeDate and
            ' ModificationDate can differ by a few ticks.
            .StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            .ModifyById = Session("ses_objEmployee").EmployeeId
            .ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End With

        Try

            objTimesheets.Save(objTimesheet, False, True)

        Catch ex As Exception

            'log me
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try

        ' Every returned detail is visited whatever its current status, approved rows included.
        ' SubmitTimesheet, by contrast, skips approved rows.
        For Each objTimesheetDetailReturn In aryTimesheetDetailReturn

            ' Each detail starts with a fresh, empty list, which the fetch below then replaces
            ' with that detail's time entries.
            aryTimesheetDetailTimeReturn = New ArrayList

            With objTimesheetDetailReturn
                .StatusId = New System.Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")  'Deleted
                .StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                .ModifyById = Session("ses_objEmployee").EmployeeId
                .ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            End With

            Try

                ' The time entries are looked up by this detail's id before the detail itself is
                ' saved. This result, not the detail, drives the inner loop below.
                aryTimesheetDetailTimeReturn = objTimesheetDetailTimes.GetTimesheetDetailTimes(True,
                                                                "",
                                                                objTimesheetDetailReturn.TimesheetDetailId.ToString,
                                                                0,
                                                                "",
                                                                "",
                                                                Nothing,
                                                                "",
                                                                Nothing,
                                                                Nothing,
                                                                "",
                                                                Nothing,
                                                                "",
                                                                Session("ses_objEmployee").AccountId.ToString(),
                                                                "",
                                                                "",
                                                                "",
                                                                "",
                                                                "",
                                                                "",
                                                                True,
                                                                "",
                                                                0,
                                                                0)

            Catch ex As Exception

                'log me
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")

            End Try

            Try

                objTimesheetDetails.Save(objTimesheetDetailReturn, False, True)

            Catch ex As Exception

                'log me
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")

            End Try

            ' If the fetch returns no entries, the detail has still been saved as Deleted and this
            ' loop does nothing.
            For Each objTimesheetDetailTimeReturn In aryTimesheetDetailTimeReturn

                With objTimesheetDetailTimeReturn
                    .StatusId = New System.Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")  'Deleted
                    .StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    .ModifyById = Session("ses_objEmployee").EmployeeId
                    .ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                End With

                Try

                    ' Each time entry is saved on its own. A failure here redirects after its
                    ' parent detail and any earlier entries have already been saved.
                    objTimesheetDetailTimes.Save(objTimesheetDetailTimeReturn, False, True)

                Catch ex As Exception

                    'log me
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")

                End Try

            Next

        Next

    End Sub

#End Region

#Region " Submit buttons click even "

    ''' <summary>
    ''' With no TimesheetId in ViewState the click does nothing, so SubmitTimesheet never runs
    ''' without an id to read.
    ''' </summary>
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click

        If Me.ViewState("TimesheetId") IsNot Nothing Then
            SubmitTimesheet()
            FillTimesheetStatusRadioList()
            ' Stores today's date in the employee's zone as a short date string in the current
            ' culture's format. For example, a UTC+10 employee clicking while the server shows
            ' 23:00 UTC records the next day. The value is written after the status list is
            ' refilled and before DateRange runs.
            Me.ViewState("btnSubmitUnSubmitDateFix") = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(CStr(Session("ses_objEmployee").Timezone.TimeZoneValue))).ToShortDateString
            DateRange()
        End If

    End Sub

    ''' <summary>
    ''' Performs the same steps as btnSubmit_Click, so a change to one handler has to be copied into
    ''' the other.
    ''' </summary>
    Private Sub btnSubmitDown_Click(sender As Object, e As EventArgs) Handles btnSubmitDown.Click

        If Me.ViewState("TimesheetId") IsNot Nothing Then
            SubmitTimesheet()
            FillTimesheetStatusRadioList()
            Me.ViewState("btnSubmitUnSubmitDateFix") = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(CStr(Session("ses_objEmployee").Timezone.TimeZoneValue))).ToShortDateString
            DateRange()
        End If

    End Sub

    ''' <summary>
    ''' Reads the timesheet id straight from ViewState and relies on the click handlers having
    ''' checked that it is set. The header is always set to Submitted and gets a new SubmittedOn,
    ''' even when every detail is already approved.
    ''' </summary>
    Private Sub SubmitTimesheet()

        Dim objTimesheet As New TTS.Timesheet
        Dim aryTimesheetDetail As New ArrayList
        Dim objTimesheetDetail As TTS.TimesheetDetail
        Dim aryTimesheetDetailTime As ArrayList

        Try

            ' As in DeleteRecords, the details and the header are both read inside one Try, so a
            ' failed read redirects before anything is saved.
            aryTimesheetDetail = objTimesheetDetails.GetTimesheetDetails(True,
                                                                         "",
                                                                         Me.ViewState("TimesheetId"),
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         0,
                                                                         0,
                                                                         0,
                                                                         0,
                                                                         "",
                                                                         Nothing,
                                                                         Nothing,
                                                                         "",
                                                                         Nothing,
                                                                         "",
                                                                         Session("ses_objEmployee").AccountId.ToString(),
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "",
                                                                         "")

            objTimesheet = objTimesheets.GetById(Me.ViewState("TimesheetId"))

        Catch ex As Exception
            'log me
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        With objTimesheet
            .StatusId = New System.Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")  'Submitted
            .StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            ' SubmittedOn is set only on the header here. Detail rows get the status and modifier
            ' fields but no submission time.
            .SubmittedOn = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            .ModifyById = Session("ses_objEmployee").EmployeeId
            .ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        End With

        Try

            ' The header is saved before the detail loop, so a failure on a later detail leaves
            ' the header Submitted.
            objTimesheets.Save(objTimesheet, False, True)

        Catch ex As Exception
            'log me
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        For Each objTimesheetDetail In aryTimesheetDetail

            ' Guid.ToString() gives lowercase, hyphenated text, so this literal must stay in that
            ' form or no entry would ever match as approved. Approved entries keep their status and
            ' get no approval record; every other status, including already submitted, is set to
            ' Submitted again.
            If objTimesheetDetail.StatusId.ToString <> "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then 'Timesheet Detail not approved so submit

                ' Unlike DeleteRecords, submitting gives no time entry a new status. Only the
                ' detail row below is updated and saved.
                aryTimesheetDetailTime = New ArrayList

                With objTimesheetDetail
                    .StatusId = New System.Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")  'Submitted
                    .StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    .ModifyById = Session("ses_objEmployee").EmployeeId
                    .ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                End With

                Try

                    ' The lookup uses the same arguments as in DeleteRecords: this detail's id and
                    ' the session account id.
                    aryTimesheetDetailTime = objTimesheetDetailTimes.GetTimesheetDetailTimes(True,
                                                                    "",
                                                                    objTimesheetDetail.TimesheetDetailId.ToString,
                                                                    0,
                                                                    "",
                                                                    "",
                                                                    Nothing,
                                                                    "",
                                                                    Nothing,
                                                                    Nothing,
                                                                    "",
                                                                    Nothing,
                                                                    "",
                                                                    Session("ses_objEmployee").AccountId.ToString(),
                                                                    "",
                                                                    "",
                                                                    "",
                                                                    "",
                                                                    "",
                                                                    "",
                                                                    True,
                                                                    "",
                                                                    0,
                                                                    0)

                Catch ex As Exception
                    'log me
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

                Try

                    ' SaveTimesheetDetailApproval runs only after this save returns, and both
                    ' calls share one Try. A failed save therefore skips the approval call and
                    ' redirects, while details saved earlier in the loop keep the Submitted
                    ' status.
                    objTimesheetDetails.Save(objTimesheetDetail, False, True)
                    SaveTimesheetDetailApproval(objTimesheetDetail)

                Catch ex As Exception
                    'log me
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try

            End If

        Next

    End Sub

#End Region

#Region "Send Email"

    ''' <summary>
    ''' Queues an approval-pending message to the approver whose id is passed in, with the employee
    ''' and project names and the period as template fields. Two checks must both pass: the
    ''' account's notification setting for this template and AllowEmail on a fixed email server
    ''' record. If either fails, nothing is sent and no error is raised.
    ''' </summary>
    Private Sub SendEmailApprovalPending(ByVal gudApprovedById As Guid, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String, ByVal strFullName As String)

        Dim myEmailNotificationAccount As New TTS.EmailNotificationAccounts
        ' The Guid string checked here is the same template id assigned to EmailTemplateId below.
        ' The two must stay equal so that the account setting being checked belongs to the
        ' template being sent.
        If myEmailNotificationAccount.IsEmailNotificationSend("f3871613-d40c-408c-bae1-e702b7c46b04", Session("ses_objEmployee").AccountId.ToString()) = True Then

            Try

                Dim objOutgoingMessage As New TTS.OutgoingMessage()
                Dim strParameters As String
                strParameters = "<Parameter>"

                With objOutgoingMessage
                    .EmailTemplateId = New System.Guid("f3871613-d40c-408c-bae1-e702b7c46b04") 'Timesheet approval pending
                    .RecipientId = gudApprovedById
                    .RecipientTypeId = New System.Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae") 'Employee
                    ' SendTime is converted into the fixed zone named here, not the employee's
                    ' zone used for the timesheet stamps, so the two clocks can show different
                    ' dates for the same moment.
                    .SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById("AUS Eastern Standard Time"))


                    ' SecurityElement.Escape replaces the five XML special characters. For
                    ' example, a name such as R&D <x> becomes R&amp;D &lt;x&gt;, so a name cannot
                    ' close or open an element.
                    strParameters = strParameters + "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                    strParameters = strParameters + "<FullName>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</FullName>"
                    strParameters = strParameters + "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"
                    ' The dates are not escaped. The & operator turns them into text with Visual
                    ' Basic's default Date-to-String conversion under the current culture, and a
                    ' date whose time part is midnight prints without a time.
                    strParameters = strParameters + "<From>" & dtStartDate & "</From>"
                    strParameters = strParameters + "<To>" & dtEndDate & "</To>"


                    ' The parameter string is built as XML by concatenation of escaped text, with one child
                    ' element per template field. The names Name, FullName, ProjectName, From and
                    ' To are what the template receives.
                    .ParameterString = strParameters & "</Parameter>"
                End With


                'Save and run notifications based on their trigger time

                Dim objEmailServerInfo As New TTS.EmailServerInfo
                Dim objEmailServerInfos As New TTS.EmailServerInfos

                ' The email server record is read by a fixed id on every call, and its AllowEmail
                ' flag is the final check before processing.
                objEmailServerInfo = objEmailServerInfos.GetById("ffb04aa6-be1b-4ab4-a320-a3ea2cb43566")

                ' When AllowEmail is false, the message built above is dropped. Nothing in this
                ' method saves or processes it.
                If objEmailServerInfo.AllowEmail = True Then
                    TTS.eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString(), False, "", False)
                End If

            Catch ex As Exception

                'log me
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Follows the same steps as SendEmailApprovalPending, but uses its own template id for both
    ''' the account check and the message, and a different recipient type for client approvers.
    ''' </summary>
    Private Sub SendEmailClientApprovalPending(ByVal gudApprovedById As Guid, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String, ByVal strFullName As String)

        Dim myEmailNotificationAccount As New TTS.EmailNotificationAccounts
        If myEmailNotificationAccount.IsEmailNotificationSend("b3755db5-f582-45b1-85a4-1c030fe1e0cc", Session("ses_objEmployee").AccountId.ToString()) = True Then

            Try

                Dim objOutgoingMessage As New TTS.OutgoingMessage()
                Dim strParameters As String
                strParameters = "<Parameter>"

                With objOutgoingMessage
                    .EmailTemplateId = New System.Guid("b3755db5-f582-45b1-85a4-1c030fe1e0cc") 'Timesheet approval pending for Client Approver
                    .RecipientId = gudApprovedById
                    .RecipientTypeId = New System.Guid("d9a37912-284f-4efb-bd12-51e8fedd7190") 'Client Worker
                    .SendTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById("AUS Eastern Standard Time"))

                    strParameters = strParameters + "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                    strParameters = strParameters + "<FullName>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</FullName>"
                    strParameters = strParameters + "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"
                    strParameters = strParameters + "<From>" & dtStartDate & "</From>"
                    strParameters = strParameters + "<To>" & dtEndDate & "</To>"


                    ' The element names match those in SendEmailApprovalPending, so both templates
                    ' receive the same five fields, built the same way from escaped names and
                    ' culture-formatted dates.
                    .ParameterString = strParameters & "</Parameter>"
                End With

                'Save and run notifications based on their trigger time
                Dim objEmailServerInfo As New TTS.EmailServerInfo
                Dim objEmailServerInfos As New TTS.EmailServerInfos

                ' Reads the same email server record as the employee version, so one AllowEmail
                ' flag controls both approval-pending notifications.
                objEmailServerInfo = objEmailServerInfos.GetById("ffb04aa6-be1b-4ab4-a320-a3ea2cb43566")

                If objEmailServerInfo.AllowEmail = True Then
                    TTS.eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString, False, "", False)
                End If

            Catch ex As Exception

                'log me
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")

            End Try
        End If

    End Sub
#End Region

End Class
