' Handles the approval and withdrawal side of a daily timesheet page: building approval rows when
' a timesheet line is submitted, withdrawing a submitted timesheet, deleting a line from the grid,
' and the audit, print and navigation buttons. In this code, records are not removed from storage.
' Each change sets a status GUID, stamps the status-change and modification dates in the current
' employee's time zone, and saves through the page's shared collection objects.
' DeleteApprovalRecord runs before new approval rows are built and after each line is withdrawn,
' so a line's older approval rows are marked deleted first. Caught exceptions are stored in
' Session("ses_objException") before a redirect to ErrorPage.aspx. The employee object in Session
' supplies the account id, employee id, manager id and time zone.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTS

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Creates one pending approval row for each approval step found for the project's approval
    ''' type in the line's account. Returns True if at least one step resolved to a non-empty
    ''' approver and was saved. Returns False when no steps match or when every step's approver is
    ''' the empty GUID.
    ''' </summary>
    Private Function SaveTimesheetDetailApproval(ByVal objTimesheetDetail As TTS.TimesheetDetail) As Boolean
        Dim blnAdd As Boolean = False
        'SEND EMAIL APPROVAL PENDING
        DeleteApprovalRecord(objTimesheetDetail)
        ' Old approval rows for this line have just been marked deleted, so resubmitting a line
        ' leaves one live set instead of stacking another on top. DeleteApprovalRecord catches its
        ' own errors.
        Try
            Dim objApprovalDetial As New TTS.ApprovalDetial
            Dim objApprovalDetials As New TTS.ApprovalDetials

            Dim objApprovalDetialSearchResult As New ArrayList
            ' Only the approval type id of the line's project and the line's account id are given
            ' as filters; every other argument is left empty, zero or a default date.
            objApprovalDetialSearchResult = objApprovalDetials.GetApprovalDetials(True, "", objTimesheetDetail.Project.TimesheetApprovalTypeId.ToString, "", "", "", 0, "", New Date(), "", New Date(), New Date(), "", objTimesheetDetail.AccountId.ToString, "", "", "", "", "", "")
            ' Each step becomes an approval row tied to the same line, timesheet, account and
            ' project, and copies the step's sequence order.
            For Each objApprovalDetial In objApprovalDetialSearchResult
                Dim objTimesheetDetailApproval As New TTS.TimesheetDetailApproval
                objTimesheetDetailApproval.TimesheetDetailId = objTimesheetDetail.TimesheetDetailId
                objTimesheetDetailApproval.TimesheetId = objTimesheetDetail.TimesheetId
                objTimesheetDetailApproval.AccountId = objTimesheetDetail.AccountId
                objTimesheetDetailApproval.ApprovalDetailId = objApprovalDetial.ApprovalDetialId
                objTimesheetDetailApproval.ProjectId = objTimesheetDetail.ProjectId
                objTimesheetDetailApproval.SequenceOrder = objApprovalDetial.SequenceOrder
                ' The row carries two statuses: its own approval status starts as not approved,
                ' while TimesheetStatusId marks the timesheet as pending.
                objTimesheetDetailApproval.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968") 'Not Approved
                objTimesheetDetailApproval.CreatedById = Session("ses_objEmployee").EmployeeId
                ' Now() is converted from server time into the employee's configured zone.
                ' FindSystemTimeZoneById throws for an id the system does not know, and the Catch
                ' below handles that.
                objTimesheetDetailApproval.CreationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                objTimesheetDetailApproval.SequenceOrder = objApprovalDetial.SequenceOrder
                objTimesheetDetailApproval.TimesheetStatusId = New Guid("12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5") 'Pending
                objTimesheetDetailApproval.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                ' The step's approval type decides whose id goes into ApprovedById: the project's
                ' manager or team lead, the client or employee named on the step, or the logged-in
                ' employee's manager. Any other type leaves ApprovedById as the new object set it.
                Select Case objApprovalDetial.ApprovalTypeId.ToString
                    Case "85d172c0-6afc-4f13-bae7-740c6be51f18" 'Project Manager
                        objTimesheetDetailApproval.ApprovedById = objTimesheetDetail.Project.ProjectManagerId
                    Case "2fc7a72f-3c2e-4839-94b4-a9852bbbe776" 'Client
                        objTimesheetDetailApproval.ApprovedById = objApprovalDetial.ApprovalbyClientEmployee
                    Case "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3" 'Specfic Employee
                        objTimesheetDetailApproval.ApprovedById = objApprovalDetial.ApprovalBySpecficEmployee
                    Case "dd9fd79c-52dc-4ac3-bfaf-c75eaf9d97e8" 'Team Lead
                        objTimesheetDetailApproval.ApprovedById = objTimesheetDetail.Project.TeamLeadId
                    Case "b626ac64-a426-47b6-b119-b73d3a57c36d" 'Line Manager
                        ' The line manager is taken from the employee in Session, not from any
                        ' field of the timesheet line.
                        objTimesheetDetailApproval.ApprovedById = Session("ses_objEmployee").EmployeeManagerId
                End Select
                ' A step whose approver is the empty GUID is neither saved nor emailed, and it
                ' does not make the function return True.
                If objTimesheetDetailApproval.ApprovedById.ToString <> "00000000-0000-0000-0000-000000000000" Then
                    objTimesheetDetailApprovals.Save(objTimesheetDetailApproval, False, True)
                    ' Picks the email template by comparing the resolved approver with the step's
                    ' client employee. For example, a specific-employee step that names the same
                    ' person as its client field still gets the client email.
                    If objTimesheetDetailApproval.ApprovedById <> objApprovalDetial.ApprovalbyClientEmployee Then
                        SendEmailApprovalPending(objTimesheetDetailApproval.ApprovedById, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName, objTimesheetDetailApproval.ApprovedBy.FullName)
                    Else
                        SendEmailClientApprovalPending(objTimesheetDetailApproval.ApprovedById, objTimesheetDetail.Timesheet.StartDate, objTimesheetDetail.Timesheet.EndDate, objTimesheetDetail.Project.ProjectName, objTimesheetDetailApproval.ApprovedBy.FullName)
                    End If
                    blnAdd = True
                End If
            Next objApprovalDetial
        Catch ex As Exception
            ' A failure partway through the loop sends the user to the error page; approval rows
            ' saved before the failure remain saved.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        Return blnAdd
    End Function
    ''' <summary>
    ''' Marks every approval row found for the line, filtered by detail id and account id, with the
    ''' deleted-approval status and a fresh status-change date, then saves each row. An empty result
    ''' changes nothing.
    ''' </summary>
    Private Sub DeleteApprovalRecord(ByVal objTimesheetDetail As TTS.TimesheetDetail)
        Dim objTimesheetDetailApproval As New TTS.TimesheetDetailApproval
        Dim objTimesheetDetailApprovalList As New ArrayList
        Try
            objTimesheetDetailApprovalList = objTimesheetDetailApprovals.GetTimesheetDetailApprovals(True, "", objTimesheetDetail.TimesheetDetailId.ToString, "", New Date(), "", "", "", objTimesheetDetail.AccountId.ToString, "", New Byte, "", New Date(), "", "", New Date(), New Date(), "", New Date(), "", "", "", "", "", "", "", "", "", "")
            For Each objTimesheetDetailApproval In objTimesheetDetailApprovalList
                objTimesheetDetailApproval.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439") 'Approval Deleted
                objTimesheetDetailApproval.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                objTimesheetDetailApprovals.Save(objTimesheetDetailApproval, False, True)
            Next objTimesheetDetailApproval
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Leaves for TimesheetDetail.aspx without saving anything on this page.
    ''' </summary>
    Private Sub btnPeriods_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPeriods.Click

        Response.Redirect("TimesheetDetail.aspx")

    End Sub
    Private Sub btnAudit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAudit.Click

        ' Audit and print both need a loaded timesheet; when ViewState has no TimesheetId, the
        ' click does nothing.
        If Not ViewState("TimesheetId") Is Nothing Then

            Response.Redirect("TimesheetAduit.aspx?TimesheetId=" & ViewState("TimesheetId"))

        End If

    End Sub
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click

        If Not ViewState("TimesheetId") Is Nothing Then

            Response.Redirect("TimesheetPrint.aspx?TimesheetId=" & ViewState("TimesheetId"))

        End If

    End Sub
    ''' <summary>
    ''' This button and btnUnSubmitDown run the same four steps in order: withdraw the timesheet,
    ''' refill the status radio list, store today's date, then call DateRange.
    ''' </summary>
    Private Sub btnUnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUnSubmit.Click

        If Not ViewState("TimesheetId") Is Nothing Then

            UnSubmitTimesheet()

            FillTimesheetStatusRadioList()

            ' Today's date in the employee's zone is written to ViewState as a short date string
            ' before DateRange runs, so the value is in place when DateRange is called.
            ViewState("btnSubmitUnSubmitDateFix") = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue())).ToShortDateString
            DateRange()
        End If


    End Sub
    ''' <summary>
    ''' Duplicates btnUnSubmit_Click for the second button; any change to one handler must be
    ''' repeated in the other.
    ''' </summary>
    Private Sub btnUnSubmitDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUnSubmitDown.Click

        If Not ViewState("TimesheetId") Is Nothing Then
            UnSubmitTimesheet()

            FillTimesheetStatusRadioList()
            ViewState("btnSubmitUnSubmitDateFix") = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue())).ToShortDateString
            DateRange()
        End If


    End Sub
    ''' <summary>
    ''' Returns a timesheet to not submitted unless the timesheet itself is approved. The timesheet
    ''' record is reset and saved first. Then each line that is not approved is reset, saved, and
    ''' has its approval rows marked deleted. Approved lines keep their status and approvals.
    ''' </summary>
    Private Sub UnSubmitTimesheet()
        Dim objTimesheet As New TTS.Timesheet
        Dim objTimesheetDetailList As New ArrayList
        Try
            ' Lines are fetched for the ViewState TimesheetId within the logged-in employee's
            ' account.
            objTimesheetDetailList = objTimesheetDetails.GetTimesheetDetails(True, "", ViewState("TimesheetId"), "", "", "", "", "", 0, 0, 0, 0, "", New Date(), New Date(), "", New Date(), "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "")
            objTimesheet = objTimesheets.GetById(ViewState("TimesheetId"))
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' When the timesheet is approved, nothing is changed, including its lines.
        If objTimesheet.StatusId.ToString() <> "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then  'approved

            ' update the status
            objTimesheet.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a") 'Not Submitted
            objTimesheet.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))

            objTimesheet.ModifyById = Session("ses_objEmployee").EmployeeId
            objTimesheet.ModificationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
            Try
                ' The timesheet record is saved before any line, so a failure on a later line
                ' leaves the timesheet already reset while some lines keep their old status.
                objTimesheets.Save(objTimesheet, False, True)
            Catch ex As Exception
                Session("ses_objException") = ex
                Response.Redirect("ErrorPage.aspx")
            End Try
            For Each objTimesheetDetail As TTS.TimesheetDetail In objTimesheetDetailList

                If objTimesheetDetail.StatusId.ToString <> "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36" Then 'approved
                    Dim objTimesheetDetailTimeList As New ArrayList
                    objTimesheetDetail.StatusId = New Guid("35dcbd01-8b93-4cfa-9039-8d38370c869a") 'Not Submitted
                    objTimesheetDetail.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                    objTimesheetDetail.ModifyById = Session("ses_objEmployee").EmployeeId
                    objTimesheetDetail.ModificationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))

                    Try
                        objTimesheetDetailTimeList = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", objTimesheetDetail.TimesheetDetailId.ToString, 0, "", "", New Date(), "", New Date(), New Date(), "", New Date(), "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0, 0)
                        ' The line is saved as not submitted before its approval rows are retired,
                        ' and both steps share one Catch.
                        objTimesheetDetails.Save(objTimesheetDetail, False, True)

                        'and get ridoff the record from the approval taable

                        DeleteApprovalRecord(objTimesheetDetail)
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                End If
            Next objTimesheetDetail

        End If

    End Sub
    ''' <summary>
    ''' Soft-deletes a timesheet line from the grid. It reads the clicked row's data key, marks the
    ''' line and each of its time entries deleted, rebinds the grid, and replays the map script when
    ''' geo mapping is on. An empty or all-zero key skips the delete, but UpdateDescription still
    ''' runs for every click on imgItemDel.
    ''' </summary>
    Private Sub Grd_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles Grd.RowCommand
        ' Only the delete image button is handled; any other grid command passes through
        ' untouched.
        If CType(e.CommandSource, Control).ID = "imgItemDel" Then

            'Rebind the data grid here 
            Dim objGridRowDelete As GridViewRow = CType(CType(e.CommandSource, ImageButton).NamingContainer, GridViewRow)
            Dim intRowIndex As Integer = objGridRowDelete.RowIndex
            ' The grid's data key for the clicked row holds the line's TimesheetDetailId.
            Dim strTimesheetDetailId As String = Grd.DataKeys(intRowIndex).Value.ToString

            If strTimesheetDetailId.Length > 0 Then
                If strTimesheetDetailId <> "00000000-0000-0000-0000-000000000000" Then
                    'Delete the Item based the itemid stored in the datakey for the row selected

                    Dim objTimesheetDetailTimeList As ArrayList
                    Try

                        Dim objTimesheetDetail As New TTS.TimesheetDetail
                        objTimesheetDetailTimeList = New ArrayList
                        objTimesheetDetail = objTimesheetDetails.GetById(strTimesheetDetailId)

                        ' Time entries are looked up by the line id and the session account before
                        ' anything is saved.
                        objTimesheetDetailTimeList = objTimesheetDetailTimes.GetTimesheetDetailTimes(True, "", strTimesheetDetailId, 0, "", "", New Date(), "", New Date(), New Date(), "", New Date(), "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", True, "", 0, 0)

                        objTimesheetDetail.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439") 'Deleted
                        objTimesheetDetail.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                        objTimesheetDetail.ModifyById = Session("ses_objEmployee").EmployeeId
                        objTimesheetDetail.ModificationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                        ' The line is saved before its time entries, so if a time-entry save
                        ' fails, the line stays deleted while later entries keep their old status.
                        objTimesheetDetails.Save(objTimesheetDetail, False, True)
                        For Each objTimesheetDetailTime As TTS.TimesheetDetailTime In objTimesheetDetailTimeList
                            objTimesheetDetailTime.StatusId = New Guid("30c0ecbb-ef4c-405f-96c1-e18f5be92439") 'Deleted
                            objTimesheetDetailTime.StatusChangeDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                            objTimesheetDetailTime.ModifyById = Session("ses_objEmployee").EmployeeId
                            objTimesheetDetailTime.ModificationDate = System.TimeZoneInfo.ConvertTime(Now(), System.TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue()))
                            objTimesheetDetailTimes.Save(objTimesheetDetailTime, False, True)
                        Next objTimesheetDetailTime
                    Catch ex As Exception
                        Session("ses_objException") = ex
                        Response.Redirect("ErrorPage.aspx")
                    End Try
                    ' Rebinding runs after the updates, whether they succeeded or not, so the grid
                    ' reflects whatever was stored.
                    DataGrid()
                    If objTimesheetSetup.UseGeoMap = True Then
                        ' Re-registers the client AssigningGeoCoordinates call for this postback
                        ' response only when UseGeoMap is set.
                        ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)
                    End If
                End If

            End If

            UpdateDescription()

        End If


    End Sub
    ''' <summary>
    ''' Shows the delete button only on data rows whose status label reads exactly "Not Submitted",
    ''' and adds a browser confirm so choosing Cancel stops the postback. On every other row, the
    ''' button keeps the visibility set in the markup.
    ''' </summary>
    Private Sub Grd_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles Grd.RowDataBound

        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim lblStatusDescription As Label = CType(e.Row.FindControl("lblStatusDescription"), Label)
            Dim imgItemDel As ImageButton = CType(e.Row.FindControl("imgItemDel"), ImageButton)
            If lblStatusDescription.Text = "Not Submitted" Then

                imgItemDel.Visible = True
                imgItemDel.Attributes.Add("onclick", "return confirm('Are you sure to delete this record?');")

            End If


        End If

    End Sub

End Class
