' Moves a timesheet and its child rows to a new status and queues approval-pending emails.
' Submission comes from either of two buttons; DeleteRecords uses the same pattern with a
' different status. Each status change reads the detail rows for the timesheet and the session
' account, saves the timesheet header with the new status and timestamps, then saves each detail
' row (and, in DeleteRecords, each detail-time row). Timestamps are the server clock converted to
' the session employee's time zone, and any failure stores the exception in session and redirects
' to ErrorPage.aspx. The page depends on ViewState("TimesheetId") and on a "ses_objEmployee"
' session object being present.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class Timesheet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Stamps one status GUID on the timesheet, on every detail row returned for it and on every
    ''' time row of those details. This method only saves rows with the new status and never removes
    ''' them.
    ''' </summary>
    Private Sub DeleteRecords(ByVal strTimesheetId As String)
        Try
            Dim objTimesheet As New TTS.Timesheet
            Dim objTimesheetDetailList As New ArrayList

            ' Only the timesheet id and the session account id carry values here; every other
            ' argument is a blank string, a zero or #1/1/1900#.
            objTimesheetDetailList = objTimesheetDetails.GetTimesheetDetails(True, "", strTimesheetId, "", _
                                                                             "", "", "", "", _
                                                                             0, 0, 0, 0, _
                                                                             "", _
                                                                             #1/1/1900#, _
                                                                             #1/1/1900#, _
                                                                             "", #1/1/1900#, _
                                                                             "", _
                                                                             Session("ses_objEmployee").AccountId.ToString, _
                                                                             "", "", "", "", _
                                                                             "", "", "", "", _
                                                                             "", "")

            ' The detail list is read before the header is saved, so the loop below works on the
            ' rows as they stood before this status change.
            objTimesheet = objTimesheets.GetById(strTimesheetId)
            objTimesheet.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
            ' Each timestamp makes its own Now() call, so StatusChangeDate and ModificationDate
            ' can differ by a few ticks. FindSystemTimeZoneById throws if the employee's
            ' TimeZoneValue is not a known zone id, and that lands in the outer Catch.
            objTimesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheet.ModifyById = Session("ses_objEmployee").EmployeeId
            objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheets.Save(objTimesheet)

            For Each objTimesheetDetail As TTS.TimesheetDetail In objTimesheetDetailList
                Dim objTimesheetDetailTimeList As New ArrayList
                objTimesheetDetail.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetail.ModifyById = Session("ses_objEmployee").EmployeeId
                objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' The detail's time rows are fetched before the detail itself is saved, so a
                ' failed fetch leaves that detail unsaved and sends the user to the error page.
                Try
                    objTimesheetDetailTimeList = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, _
                                                                                     0, "", "", #1/1/1900#, "", _
                                                                                     #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                                                                                     Session("ses_objEmployee").AccountId.ToString, "", "", "", _
                                                                                     "", "", "", True, "", 0, 0)
                    objTimesheetDetails.Save(objTimesheetDetail)
                Catch ex As Exception
                    Session("ses_objException") = ex
                    Response.Redirect("ErrorPage.aspx")
                End Try
                ' Time rows get the same status and timestamps as their detail. An empty list
                ' simply skips this loop.
                For Each objTimesheetDetailTime As TTS.TimesheetDetailTime In objTimesheetDetailTimeList
                    objTimesheetDetailTime.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                    objTimesheetDetailTime.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objTimesheetDetailTime.ModifyById = Session("ses_objEmployee").EmployeeId
                    objTimesheetDetailTime.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    Try
                        objTimesheetDetailTimes.Save(objTimesheetDetailTime)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                Next
            Next
        Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException
            ' Response.Redirect ends the request by raising ThreadAbortException. The When filter
            ' lets that exception pass instead of treating the redirect itself as a new error.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when no timesheet id is held in ViewState, so SubmitTimesheet is never called
    ''' without one. The status list and date range are rebuilt only after the submission has run.
    ''' </summary>
    Private Sub btnSubmit_Click(sender As Object, e As System.EventArgs) Handles btnSubmit.Click
        If ViewState("TimesheetId") Is Nothing Then
            Exit Sub
        End If
        ' update timesheet records status
        SubmitTimesheet()
        ' fill the status list
        FillTimesheetStatusRadioList()
        ' get the date range of the week
        DateRange()
    End Sub

    ''' <summary>
    ''' Runs the same sequence as btnSubmit_Click, so any change to the submit flow must be made in
    ''' both handlers.
    ''' </summary>
    Private Sub btnSubmitDown_Click(sender As Object, e As System.EventArgs) Handles btnSubmitDown.Click
        If ViewState("TimesheetId") Is Nothing Then
            Exit Sub
        End If
        ' update timesheet records status
        SubmitTimesheet()
        ' fill the status list
        FillTimesheetStatusRadioList()
        ' get the date range of the week
        DateRange()
    End Sub

    ''' <summary>
    ''' Sets the header and every eligible detail row to one status GUID. The header also gets
    ''' SubmittedOn, which DeleteRecords does not set.
    ''' </summary>
    Private Sub SubmitTimesheet()
        ' change timesheet status to SUBMITTED
        Try
            Dim objTimesheet As New TTS.Timesheet
            Dim objTimesheetDetailList As New ArrayList

            ' ViewState returns Object, so the id reaches GetTimesheetDetails and GetById through
            ' late-bound conversion. The guard in both button handlers ensures it is not Nothing.
            objTimesheetDetailList = objTimesheetDetails.GetTimesheetDetails(True, "", ViewState("TimesheetId"), _
                                                                             "", "", "", "", "", _
                                                                             0, 0, 0, 0, _
                                                                             "", _
                                                                             #1/1/1900#, _
                                                                             #1/1/1900#, _
                                                                             "", #1/1/1900#, _
                                                                             "", _
                                                                             Session("ses_objEmployee").AccountId.ToString, _
                                                                             "", "", "", "", _
                                                                             "", "", "", "", _
                                                                             "", "")

            ' The header is saved before any detail, so a failure inside the loop leaves the
            ' header submitted and only some details updated.
            objTimesheet = objTimesheets.GetById(ViewState("TimesheetId"))
            objTimesheet.StatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
            objTimesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            ' SubmittedOn uses the same employee-zone conversion as the other timestamps, through
            ' a separate Now() call.
            objTimesheet.SubmittedOn = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheet.ModifyById = Session("ses_objEmployee").EmployeeId
            objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheets.Save(objTimesheet)

            For Each objTimesheetDetail As TTS.TimesheetDetail In objTimesheetDetailList
                ' Guid.ToString gives lowercase hyphenated text, so the literal must stay in that
                ' form for the match to work. Details whose StatusId already equals it keep their
                ' status and get no SaveTimesheetDetailApproval call.
                If Not objTimesheetDetail.StatusId.ToString = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then

                    Dim objTimesheetDetailTimeList As New ArrayList
                    objTimesheetDetail.StatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
                    objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objTimesheetDetail.ModifyById = Session("ses_objEmployee").EmployeeId
                    objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    Try
                        objTimesheetDetailTimeList = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, _
                                                                                         0, "", "", #1/1/1900#, "", _
                                                                                         #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", _
                                                                                         Session("ses_objEmployee").AccountId.ToString, "", "", "", _
                                                                                         "", "", "", True, "", 0, 0)
                        ' The detail save and SaveTimesheetDetailApproval share one Try. The
                        ' approval call therefore runs only after the save succeeds, and a failure
                        ' stops at that detail with earlier details already saved.
                        objTimesheetDetails.Save(objTimesheetDetail)
                        SaveTimesheetDetailApproval(objTimesheetDetail)
                    Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try

                End If
            Next
        Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Queues one templated email to gudApprovedById, but only when notifications for this template
    ''' are enabled for the session account and the email server settings allow sending. The
    ''' template GUID is used both for the enablement check and as the message's EmailTemplateId.
    ''' </summary>
    Private Sub SendEmailApprovalPending(ByVal gudApprovedById As Guid, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String, ByVal strFullName As String)
        Dim objEmailNotificationAccount As New TTS.EmailNotificationAccounts

        ' When this check returns False, nothing is built or queued and no error is raised.
        If objEmailNotificationAccount.IsEmailNotificationSend("f3871613-d40c-408c-bae1-e702b7c46b04", Session("ses_objEmployee").AccountId.ToString) = True Then

            Dim objEmailServerInfo As TTS.EmailServerInfo
            Dim objEmailServerInfos As TTS.EmailServerInfos
            Dim objOutgoingMessage As TTS.OutgoingMessage
            Dim strParameter As String

            Try
                objOutgoingMessage = New TTS.OutgoingMessage
                strParameter = "<Parameter>"
                objOutgoingMessage.EmailTemplateId = New Guid("f3871613-d40c-408c-bae1-e702b7c46b04")
                objOutgoingMessage.RecipientId = gudApprovedById
                objOutgoingMessage.RecipientTypeId = New Guid("fdfc3c2d-4923-4502-91c4-e0a70b78ffae")
                ' SendTime uses a fixed zone, "AUS Eastern Standard Time", not the session
                ' employee's zone used for the timesheet timestamps.
                objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById("AUS Eastern Standard Time"))
                ' The parameter XML is built by plain concatenation, with the name values
                ' XML-escaped before they are inserted.
                strParameter = strParameter & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                ' Name carries the passed-in name and FullName carries the session employee's
                ' name. Escape turns characters such as & and < into entities, so "A & B" becomes
                ' "A &amp; B" and the XML stays well formed.
                strParameter = strParameter & "<FullName>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</FullName>"
                strParameter = strParameter & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"
                ' Both dates are turned into text by implicit conversion under the current
                ' culture, without escaping. Their format in the message therefore follows the
                ' server culture.
                strParameter = strParameter & "<From>" & dtStartDate & "</From>"
                strParameter = strParameter & "<To>" & dtEndDate & "</To>"
                objOutgoingMessage.ParameterString = strParameter & "</Parameter>"

                objEmailServerInfo = New TTS.EmailServerInfo()
                objEmailServerInfos = New TTS.EmailServerInfos()
                ' The server settings row is fetched by a fixed id. The first New EmailServerInfo
                ' is replaced by the GetById result, so only AllowEmail on that row decides
                ' whether Process is called.
                objEmailServerInfo = objEmailServerInfos.GetById("ffb04aa6-be1b-4ab4-a320-a3ea2cb43566")

                If objEmailServerInfo.AllowEmail = True Then
                    ' Process receives the finished message and the session account id; the
                    ' remaining arguments are fixed at False, "" and False.
                    TTS.eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString, False, "", False)
                End If
            Catch ex As Exception
                ' goes to error webpage
                Session("ses_objException") = ex
                ' Any exception here, including from Process, sends the user to the error page,
                ' even though the timesheet changes made before this call are already saved.
                Response.Redirect("ErrorPage.aspx")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Same flow as SendEmailApprovalPending but with its own template GUID, used both in the
    ''' enablement check and as EmailTemplateId, and its own RecipientTypeId. A change to the
    ''' parameter XML should be made in both methods.
    ''' </summary>
    Private Sub SendEmailClientApprovalPending(ByVal gudApprovedById As Guid, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal strProjectName As String, ByVal strFullName As String)
        Dim objEmailNotificationAccount As New TTS.EmailNotificationAccounts

        If objEmailNotificationAccount.IsEmailNotificationSend("b3755db5-f582-45b1-85a4-1c030fe1e0cc", Session("ses_objEmployee").AccountId.ToString) = True Then

            Dim objEmailServerInfo As TTS.EmailServerInfo
            Dim objEmailServerInfos As TTS.EmailServerInfos
            Dim objOutgoingMessage As TTS.OutgoingMessage
            Dim strParameter As String

            Try
                objOutgoingMessage = New TTS.OutgoingMessage
                strParameter = "<Parameter>"
                objOutgoingMessage.EmailTemplateId = New Guid("b3755db5-f582-45b1-85a4-1c030fe1e0cc")
                objOutgoingMessage.RecipientId = gudApprovedById
                ' This recipient type GUID is the only other value that differs from
                ' SendEmailApprovalPending. The recipient is still the passed gudApprovedById.
                objOutgoingMessage.RecipientTypeId = New Guid("d9a37912-284f-4efb-bd12-51e8fedd7190")
                objOutgoingMessage.SendTime = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById("AUS Eastern Standard Time"))
                strParameter = strParameter & "<Name>" & System.Security.SecurityElement.Escape(strFullName) & "</Name>"
                strParameter = strParameter & "<FullName>" & System.Security.SecurityElement.Escape(CStr(Session("ses_objEmployee").FullName)) & "</FullName>"
                strParameter = strParameter & "<ProjectName>" & System.Security.SecurityElement.Escape(strProjectName) & "</ProjectName>"
                strParameter = strParameter & "<From>" & dtStartDate & "</From>"
                strParameter = strParameter & "<To>" & dtEndDate & "</To>"
                objOutgoingMessage.ParameterString = strParameter & "</Parameter>"

                objEmailServerInfo = New TTS.EmailServerInfo()
                objEmailServerInfos = New TTS.EmailServerInfos()
                ' This reads the same server settings row as SendEmailApprovalPending, so one
                ' AllowEmail value gates both kinds of message.
                objEmailServerInfo = objEmailServerInfos.GetById("ffb04aa6-be1b-4ab4-a320-a3ea2cb43566")

                If objEmailServerInfo.AllowEmail = True Then
                    TTS.eLib.Process(objOutgoingMessage, Session("ses_objEmployee").AccountId.ToString, False, "", False)
                End If
            Catch ex As Exception
                ' goes to error webpage
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try

        End If

    End Sub

End Class
