' Handles the approval and unsubmit work of the timesheet page: it builds approval rows for a
' timesheet line, reverts a submitted timesheet, and soft-removes grid lines.
' SaveTimesheetDetailApproval first calls DeleteApprovalRecord to restamp the line's existing
' approval rows. It then creates one approval row for each configured approval step and emails
' each approver. UnSubmitTimesheet calls DeleteApprovalRecord for every line it reverts, so
' approval rows are never physically removed here. Every timestamp is the server clock converted
' into the timezone of the employee in Session("ses_objEmployee"). Every failure is stored in
' Session("ses_objException") before redirecting to ErrorPage.aspx.
Imports TTS
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Drawing.Imaging
Imports System.Web
Partial Public Class Timesheet
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Returns True only if at least one approval row was saved. For example, with three steps
    ''' where one approver resolves to the empty GUID, two rows are saved and the result is True; if
    ''' every step resolves to the empty GUID, it returns False.
    ''' </summary>
    Private Function SaveTimesheetDetailApproval(ByVal objTimesheetDetail As TTS.TimesheetDetail) As Boolean
        Dim blnSave As Boolean = False

        'First delete those records which are deleted 

        DeleteApprovalRecord(objTimesheetDetail)
        Try
            Dim objApprovalDetial As New TTS.ApprovalDetial
            Dim objApprovalDetials As New TTS.ApprovalDetials
            Dim arrApprovalDetial As New ArrayList
            ' Only the approval type of the line's project and the line's account id are passed as
            ' filters; the other arguments are empty strings, zero or New Date.
            arrApprovalDetial = objApprovalDetials.GetApprovalDetials(True, "", objTimesheetDetail.Project.TimesheetApprovalTypeId.ToString, "", "", "", 0, "", New Date, "", New Date, New Date, "", objTimesheetDetail.AccountId.ToString, "", "", "", "", "", "")
            For Each objApprovalDetial In arrApprovalDetial

                Dim objTimesheetDetailApproval As New TTS.TimesheetDetailApproval
                objTimesheetDetailApproval.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId
                objTimesheetDetailApproval.TimesheetId = objTimesheetDetail.TimesheetId
                objTimesheetDetailApproval.AccountId = objTimesheetDetail.AccountId
                objTimesheetDetailApproval.ApprovalDetailId = objApprovalDetial.ApprovalDetialId
                objTimesheetDetailApproval.ProjectId = objTimesheetDetail.ProjectId
                ' SequenceOrder is copied from the step so each approval row keeps its step's
                ' position in the approval chain.
                objTimesheetDetailApproval.SequenceOrder = objApprovalDetial.SequenceOrder
                ' StatusId and TimesheetStatusId are two separate fields, each set to its own
                ' fixed GUID on every new row.
                objTimesheetDetailApproval.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
                objTimesheetDetailApproval.CreatedById = Session("ses_objEmployee").EmployeeId
                objTimesheetDetailApproval.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetailApproval.TimesheetStatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5")
                objTimesheetDetailApproval.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                ' Picks the approver from the step's approval type: the project manager, the
                ' step's client employee, the step's specific employee, the project team lead, or
                ' the logged-in employee's manager. A type that matches none of the five cases
                ' leaves ApprovedById as a new TimesheetDetailApproval holds it.
                Select Case objApprovalDetial.ApprovalTypeId.ToString
                    Case "85d172c0-6afc-4f13-bae7-740c6be51f18"
                        objTimesheetDetailApproval.ApprovedById = objTimesheetDetail.Project.ProjectManagerId
                    Case "2fc7a72f-3c2e-4839-94b4-a9852bbbe776"
                        objTimesheetDetailApproval.ApprovedById = objApprovalDetial.ApprovalbyClientEmployee
                    Case "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3"
                        objTimesheetDetailApproval.ApprovedById = objApprovalDetial.ApprovalBySpecficEmployee
                    Case "dd9fd79c-52dc-4ac3-bfaf-c75eaf9d97e8"
                        objTimesheetDetailApproval.ApprovedById = objTimesheetDetail.Project.TeamLeadId
                    Case "b626ac64-a426-47b6-b119-b73d3a57c36d"
                        objTimesheetDetailApproval.ApprovedById = Session("ses_objEmployee").EmployeeManagerId
                End Select
                ' A step whose approver resolves to the empty GUID is skipped entirely: no row is
                ' saved, no email is sent, and blnSave is left unchanged.
                If objTimesheetDetailApproval.ApprovedById.ToString <> "00000000-0000-0000-0000-000000000000" Then
                    objTimesheetDetailApprovals.Save(objTimesheetDetailApproval, False, True)

                    ' The email template is chosen by comparing the resolved approver with the
                    ' step's client employee. Any approver equal to that id gets the client email,
                    ' whichever case resolved it.
                    If objTimesheetDetailApproval.ApprovedById <> objApprovalDetial.ApprovalbyClientEmployee Then
                        SendEmailApprovalPending(objTimesheetDetailApproval.ApprovedById, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName, objTimesheetDetailApproval.ApprovedBy.FullName)
                    Else
                        SendEmailClientApprovalPending(objTimesheetDetailApproval.ApprovedById, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName, objTimesheetDetailApproval.ApprovedBy.FullName)
                    End If
                    blnSave = True
                End If

            Next
        Catch exp As Exception When Not TypeOf exp Is System.Threading.ThreadAbortException
            ' Reached for any failure except ThreadAbortException. Response.Redirect raises that
            ' exception itself, and the When filter stops it from being caught as an error here.
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
        Return blnSave
    End Function
    ''' <summary>
    ''' Loads every approval row for the line in its account, then restamps each with a fixed status
    ''' GUID and a new status-change time. Each row is saved on its own and none is deleted; an
    ''' empty list does nothing.
    ''' </summary>
    Private Sub DeleteApprovalRecord(ByVal objTimesheetDetail As TTS.TimesheetDetail)
        Dim objTimesheetDetailApproval As New TTS.TimesheetDetailApproval
        Dim arrTimesheetDetailApprovals As New ArrayList
        Try

            arrTimesheetDetailApprovals = objTimesheetDetailApprovals.GetTimesheetDetailApprovals(True, "", objTimesheetDetail.TimesheetDetailId.ToString, "", New Date, "", "", "", objTimesheetDetail.AccountId.ToString, "", 0, "", New Date, "", "", New Date, New Date, "", New Date, "", "", "", "", "", "", "", "", "", "")
            For Each objTimesheetDetailApproval In arrTimesheetDetailApprovals
                objTimesheetDetailApproval.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                objTimesheetDetailApproval.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                objTimesheetDetailApprovals.Save(objTimesheetDetailApproval, False, True)
            Next
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub

    Private Sub btnPeriods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPeriods.Click
        Response.Redirect("TimesheetDetail.aspx")
    End Sub
    Private Sub btnAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAudit.Click
        ' ViewState("TimesheetId") guards the audit, print and unsubmit buttons; with no timesheet
        ' loaded, clicking them does nothing.
        If ViewState("TimesheetId") IsNot Nothing Then
            Response.Redirect("TimesheetAduit.aspx?TimesheetId=" & ViewState("TimesheetId"))
        End If
    End Sub
    Private Sub btnDayView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDayView.Click
        Response.Redirect("TimesheetDaily.aspx")
    End Sub
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If ViewState("TimesheetId") IsNot Nothing Then
            Response.Redirect("TimesheetPrint.aspx?TimesheetId=" & ViewState("TimesheetId"))
        End If
    End Sub
    ''' <summary>
    ''' After reverting, the status radio list and the date range are refilled so the page shows the
    ''' new state. btnUnSubmitDown runs the same three steps for the second button.
    ''' </summary>
    Private Sub btnUnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSubmit.Click
        If ViewState("TimesheetId") IsNot Nothing Then
            UnSubmitTimesheet()
            FillTimesheetStatusRadioList()
            DateRange()
        End If

    End Sub
    Private Sub btnUnSubmitDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSubmitDown.Click
        If ViewState("TimesheetId") IsNot Nothing Then
            UnSubmitTimesheet()
            FillTimesheetStatusRadioList()
            DateRange()
        End If

    End Sub
    ''' <summary>
    ''' Sets the timesheet, and each line that passes its own status check, to one fixed status
    ''' GUID. Each line's approval rows are then restamped through DeleteApprovalRecord.
    ''' </summary>
    Private Sub UnSubmitTimesheet()
        Dim objTimesheet As New TTS.Timesheet
        Dim arrTimesheetDetail As New ArrayList
        Try
            ' Lines are filtered by the timesheet id in ViewState and the session employee's
            ' account, and are loaded before the header is changed.
            arrTimesheetDetail = objTimesheetDetails.GetTimesheetDetails(True, "", ViewState("TimesheetId"), "", "", "", "", "", 0, 0, 0, 0, "", New Date, New Date, "", New Date, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "")
            objTimesheet = objTimesheets.GetById(ViewState("TimesheetId"))
        Catch exp As Exception
            Session("ses_objException") = exp
            Response.Redirect("ErrorPage.aspx")
        End Try


        '*********Status = Approved is skipped**************
        If objTimesheet.StatusId.ToString <> "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then
            'Update Timesheet status

            objTimesheet.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
            ' StatusChangeDate and ModificationDate each take a separate conversion of the server
            ' clock into the employee's timezone, so they can differ slightly.
            objTimesheet.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimesheet.ModifyById = Session("ses_objEmployee").EmployeeId
            objTimesheet.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            Try
                objTimesheets.Save(objTimesheet, False, True)
            Catch exp As Exception
                Session("ses_objException") = exp
                Response.Redirect("ErrorPage.aspx")
            End Try

            Dim objTimesheetDetail As TTS.TimesheetDetail
            'Update Timesheet details status
            For Each objTimesheetDetail In arrTimesheetDetail
                ' Each line is checked on its own. For example, a timesheet that passes the check
                ' with line A in the excluded status and line B in another status reverts only B
                ' and restamps only B's approval rows.
                If objTimesheetDetail.StatusId.ToString <> "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then 'Its status is not approved

                    'Update Approval History Entries 
                    Dim arrTimesheetDetailTimes As New ArrayList
                    objTimesheetDetail.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a")
                    objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                    objTimesheetDetail.ModifyById = Session("ses_objEmployee").EmployeeId
                    objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))

                    Try
                        arrTimesheetDetailTimes = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0, "", "", New Date, "", New Date, New Date, "", New Date, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0, 0)
                        ' The line is saved first, and its approval rows are then restamped
                        ' through DeleteApprovalRecord, which is the same step
                        ' SaveTimesheetDetailApproval runs before building new rows.
                        objTimesheetDetails.Save(objTimesheetDetail, False, True)
                        DeleteApprovalRecord(objTimesheetDetail)
                    Catch exp As Exception
                        Session("ses_objException") = exp
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only commands from the imgItemDel button are handled. The row comes from the button's
    ''' NamingContainer, and the line id comes from Grd.DataKeys at that row index.
    ''' </summary>
    Private Sub Grd_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles Grd.RowCommand
        If CType(e.CommandSource, System.Web.UI.Control).ID = "imgItemDel" Then
            Dim row As GridViewRow = (CType(CType(e.CommandSource, System.Web.UI.WebControls.ImageButton).NamingContainer, GridViewRow))
            Dim index As Integer = row.RowIndex

            Dim strTimesheetDetailId As String = Grd.DataKeys(index).Value.ToString
            ' An empty or all-zero key skips the status update, the rebind and the geo script, but
            ' UpdateDescription still runs below.
            If strTimesheetDetailId.Length > 0 Then
                If strTimesheetDetailId <> "00000000-0000-0000-0000-000000000000" Then

                    Try
                        Dim objTimesheetDetail As New TTS.TimesheetDetail
                        Dim arrTimesheetDetailTime As New ArrayList
                        objTimesheetDetail = objTimesheetDetails.GetById(strTimesheetDetailId)
                        ' Time entries are loaded by the line id and the session employee's
                        ' account before the line itself is changed.
                        arrTimesheetDetailTime = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", strTimesheetDetailId, 0, "", "", New Date, "", New Date, New Date, "", New Date, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0, 0)
                        '*************update the values to be deleted which will not break the approval history
                        objTimesheetDetail.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                        objTimesheetDetail.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        objTimesheetDetail.ModifyById = Session("ses_objEmployee").EmployeeId
                        objTimesheetDetail.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                        ' The line, and after it each of its time entries, gets the same fixed
                        ' status GUID and is saved one record at a time instead of being deleted.
                        objTimesheetDetails.Save(objTimesheetDetail, False, True)

                        Dim objTimesheetDetailTime As TTS.TimesheetDetailTime
                        For Each objTimesheetDetailTime In arrTimesheetDetailTime
                            objTimesheetDetailTime.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439")
                            objTimesheetDetailTime.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            objTimesheetDetailTime.ModifyById = Session("ses_objEmployee").EmployeeId
                            objTimesheetDetailTime.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
                            objTimesheetDetailTimes.Save(objTimesheetDetailTime, False, True)

                        Next

                    Catch exp As Exception
                        Session("ses_objException") = exp
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                    ' The grid is rebound after the change. The geo-coordinate startup script is
                    ' registered through ScriptManager only when the setup's UseGeoMap is True.
                    DataGrid()
                    If objTimesheetSetup.UseGeoMap Then
                        ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
                    End If
                End If
            End If
            ' Runs whenever the delete button raised the command, whether or not a line was
            ' changed.
            UpdateDescription()
        End If
    End Sub

    ''' <summary>
    ''' The delete button is made visible only on data rows whose status label text is exactly "Not
    ''' Submitted". It gets a browser confirm, and declining the confirm returns false and cancels
    ''' the postback.
    ''' </summary>
    Private Sub Grd_RowDataBound(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles Grd.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            If CType(e.Row.FindControl("lblStatusDescription"), Label).Text = "Not Submitted" Then
                CType(e.Row.FindControl("imgItemDel"), ImageButton).Visible = True
                CType(e.Row.FindControl("imgItemDel"), ImageButton).Attributes.Add("onclick", "return confirm('Are you sure to delete this record?');")
            End If
        End If
    End Sub

End Class
