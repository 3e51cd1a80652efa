Imports TTS
''' <summary>
''' Page that lists an employee's time-off balances in a grid and lets the user apply a reset to
''' those balances by policy.
''' </summary>
Public Class EmployeeTimeOffStatus
    Inherits System.Web.UI.Page
    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objEmployeeTimeOffStatuss As New EmployeeTimeOffStatuss
    Dim dtEmployeeTimeOffStatus As New DataTable
    ''' <summary>
    ''' SQL select list for the grid. Style 107 formats the dates as "Mon dd, yyyy", so a stored
    ''' 1900-01-01 becomes "Jan 01, 1900", which is the text ChangeDefaultDateValues blanks out.
    ''' </summary>
    Dim strFieldEmployeeTimeOffStatus() As String = {"tblEmployeeTimeOffStatus.EmployeeTimeOffStatusId", "tblTimeOffType.Name as TimeOffTypeName", "tblEmployeeTimeOffStatus.Earned", "tblEmployeeTimeOffStatus.Consumed", "tblEmployeeTimeOffStatus.Available", "tblEmployeeTimeOffStatus.CarryForward", " LEFT(CONVERT(VARCHAR,tblEmployeeTimeOffStatus.LastEarnedDate, 107), 12) as LastEarnedDate", " LEFT(CONVERT(VARCHAR,tblEmployeeTimeOffStatus.LastResetDate, 107), 12) as LastResetDate"}
    ''' <summary>
    ''' A left outer join keeps status rows whose TimeOffTypeId has no matching type;
    ''' TimeOffTypeName is then null for those rows.
    ''' </summary>
    Dim strJoinEmployeeTimeOffStatus() As String = {" LEFT OUTER JOIN tblTimeOffType on tblEmployeeTimeOffStatus.TimeOffTypeId = tblTimeOffType.TimeOffTypeId"}
    ''' <summary>
    ''' Read from the query string on every request, including postbacks. Both the grid query and
    ''' the reset handler depend on it.
    ''' </summary>
    Dim strEmployeeId As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session object the user is sent to the login page, and nothing below runs.
        If (Session("ses_object_type") Is Nothing) Then
            Me.Response.Redirect("Login.aspx")
            Response.End()
        End If
        strEmployeeId = Request.QueryString("EmployeeId")
        ' In VB, comparing a String with = Nothing treats Nothing as an empty string, so both a
        ' missing and an empty EmployeeId parameter stop the page here.
        If strEmployeeId = Nothing Then
            Response.Write("You are not authorized to view this page.")
            Response.End()
        End If
        ' Runs on every request, postbacks included, so the privilege check and headers are always
        ' applied before any event handler.
        Call LoadTag()
        ' Registered on each load so the client-side table setup runs again after every round
        ' trip.
        ScriptManager.RegisterClientScriptBlock(Me.Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        If Not IsPostBack Then

            Dim objHeader As NavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With objHeader
                .AddLink("Employees", "Employees.aspx")
                .AddLink("Employee Time Off", "EmployeeTimeOffEntry.aspx?EmployeeId=" & strEmployeeId)
            End With
            Dim tagMenu1 As MenuTag = CType(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu1
                .strMenuId = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
                .strMenuItem = "Employee"
            End With
            ' The grid is bound only on first load. On postbacks it keeps its rows from view
            ' state, unless a handler such as the reset rebinds it.
            Call DataGridEmployeeTimeOffStatus()
        End If

    End Sub

    Private Sub LoadTag()
        Dim tagStartTag As StartTags = CType(Page.FindControl("tagStartTags"), StartTags)
        tagStartTag.SetFilePrivileges()

        Dim tagH As HeaderTag = CType(Page.FindControl("tagHeader"), HeaderTag)
        tagH.strHeader = "Employee Time Off"
        Dim tagFormC As FormTagC = CType(Page.FindControl("FormTagC1"), FormTagC)
        tagFormC.strHeader = "Employee Time Off"
    End Sub

    Private Sub DataGridEmployeeTimeOffStatus()
        Try
            ' Filters by the query-string employee and the session employee's account. The other
            ' arguments use the same empty-string, zero and #1/1/1900# values passed by the other
            ' lookups in this page.
            dtEmployeeTimeOffStatus = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatusDataTable(True, "", strEmployeeId, "", 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", strFieldEmployeeTimeOffStatus, _
                                                strJoinEmployeeTimeOffStatus)
        Catch ex As Exception
            ' The exception is kept in session for ErrorPage. Redirect ends the response, so the
            ' binding below is not reached.
            Session("ses_objException") = ex
            Me.Response.Redirect("ErrorPage.aspx")
        End Try

        grdEmployeeTimeOffStatus.DataSource = dtEmployeeTimeOffStatus
        grdEmployeeTimeOffStatus.DataBind()
        ' Must follow DataBind, because the grid rows whose cells it edits exist only after
        ' binding.
        ChangeDefaultDateValues()
        If dtEmployeeTimeOffStatus.Rows.Count <= 0 Then
            lblNoRecordMessageStatus.Visible = True
            lblNoRecordMessageStatus.Text = "<br/>(No Employee Time Off Status found)"
        Else
            lblNoRecordMessageStatus.Visible = False
        End If
    End Sub

    Private Sub btnback_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback.Click
        Response.Redirect("Employees.aspx")
    End Sub

    ''' <summary>
    ''' Blanks cells 6 and 7 (the two date columns) in each bound row when they hold the formatted
    ''' 1900-01-01 value, so unset dates show as empty.
    ''' </summary>
    Public Sub ChangeDefaultDateValues()
        Dim intCount As Integer
        For intCount = 0 To grdEmployeeTimeOffStatus.Rows.Count - 1
            If grdEmployeeTimeOffStatus.Rows(intCount).Cells(6).Text = "Jan 01, 1900" Then
                grdEmployeeTimeOffStatus.Rows(intCount).Cells(6).Text = ""
            End If
            If grdEmployeeTimeOffStatus.Rows(intCount).Cells(7).Text = "Jan 01, 1900" Then
                grdEmployeeTimeOffStatus.Rows(intCount).Cells(7).Text = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each time-off type of the account, adds the policy's earn hours to the employee's status
    ''' row and writes a carry-forward record, then refreshes the grid.
    ''' </summary>
    Private Sub btnResetPolicy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetPolicy.Click
        Dim objEmployee As New TTS.Employee()
        Dim objEmployeeTimeOffCarryFarword As EmployeeTimeOffCarryFarword
        Dim objEmployeeTimeOffCarryFarwords As EmployeeTimeOffCarryFarwords
        Dim objEmployees As New TTS.Employees()
        Dim arrayEmployeeTimeOffStatus As New ArrayList()
        Dim objEmployeeTimeOffStatuss As New EmployeeTimeOffStatuss()
        objEmployeeTimeOffCarryFarwords = New EmployeeTimeOffCarryFarwords()

        Dim objTimeOffPolicy As New TTS.TimeOffPolicy()
        Dim arrayTimeOffPolicyDetials As ArrayList
        Dim objTimeOffPolicyDetial As TimeOffPolicyDetial
        Dim objTimeOffPolicyDetials As TTS.TimeOffPolicyDetials
        Dim objTimeOffPolicys As New TTS.TimeOffPolicys()
        arrayTimeOffPolicyDetials = New ArrayList()
        objTimeOffPolicyDetials = New TTS.TimeOffPolicyDetials()
        Dim arrayTimeOffTypes As New ArrayList()
        Dim objTimeOffTypes As New TimeOffTypes()
        Dim objEmployeeTimeOffStatus As TTS.EmployeeTimeOffStatus
        Dim objTimeOffType As TimeOffType
        Dim dblTotalAvailableTime As Integer

        ' The employee's policy id selects the policy whose details supply the earn hours and
        ' maximum for each type.
        objEmployee = objEmployees.GetById(strEmployeeId)
        With objTimeOffPolicys
            objTimeOffPolicy = .GetById(objEmployee.EmployeeTimeOffPolicyId.ToString)
        End With
        arrayTimeOffTypes = objTimeOffTypes.GetTimeOffTypes(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
        For Each objTimeOffType In arrayTimeOffTypes
            objEmployeeTimeOffCarryFarword = New EmployeeTimeOffCarryFarword()
            arrayEmployeeTimeOffStatus = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatuss(True, "", strEmployeeId, objTimeOffType.TimeOffTypeId.ToString, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "")

            With objTimeOffPolicyDetials
                arrayTimeOffPolicyDetials = .GetTimeOffPolicyDetials(True, "", objTimeOffPolicy.TimeOffPolicyId.ToString, objTimeOffType.TimeOffTypeId.ToString, #1/1/1900#, 0, 0, "", "", 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "")
            End With
            ' A type is skipped unless it has both a policy detail and a status row. Only the
            ' first match of each is used.
            If arrayTimeOffPolicyDetials.Count = 0 OrElse arrayEmployeeTimeOffStatus.Count = 0 Then Continue For
            objTimeOffPolicyDetial = arrayTimeOffPolicyDetials(0)
            objEmployeeTimeOffStatus = arrayEmployeeTimeOffStatus(0)
            dblTotalAvailableTime = 0
            ' The timestamp is the current time converted to the session employee's time zone.
            ' FindSystemTimeZoneById throws if the stored id is not a known system zone.
            objEmployeeTimeOffCarryFarword.CarryFarwordDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objEmployeeTimeOffCarryFarword.EmployeeId = Guid.Parse(strEmployeeId)
            ' Example: Available 10 and EarnHours 8 give OldValue 10 and NewValue 18. NewValue is
            ' computed here, before the cap below is applied.
            objEmployeeTimeOffCarryFarword.NewValue = objEmployeeTimeOffStatus.Available + objTimeOffPolicyDetial.EarnHours
            objEmployeeTimeOffCarryFarword.OldValue = objEmployeeTimeOffStatus.Available

            objEmployeeTimeOffCarryFarword.TimeOffTypeId = objTimeOffType.TimeOffTypeId
            ' Continuing the example: Earned rises by 8, Consumed becomes 0, CarryForward takes
            ' the old Available of 10, and Available becomes 18.
            objEmployeeTimeOffStatus.Earned += objTimeOffPolicyDetial.EarnHours
            objEmployeeTimeOffStatus.Consumed = 0
            objEmployeeTimeOffStatus.CarryForward = objEmployeeTimeOffStatus.Available
            objEmployeeTimeOffStatus.Available += objTimeOffPolicyDetial.EarnHours
            dblTotalAvailableTime = objEmployeeTimeOffStatus.Available
            objEmployeeTimeOffStatus.LastResetDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            ' With MaximumAvailableHour 15, Available 18 is reduced to 15. A total exactly equal
            ' to the maximum is set to the same value.
            If dblTotalAvailableTime >= objTimeOffPolicyDetial.MaximumAvailableHour Then
                objEmployeeTimeOffStatus.Available = objTimeOffPolicyDetial.MaximumAvailableHour
            End If
            ' The status row is saved first and then the carry-forward record, once per qualifying
            ' type.
            objEmployeeTimeOffStatuss.Save(objEmployeeTimeOffStatus, True, True)
            objEmployeeTimeOffCarryFarwords.Save(objEmployeeTimeOffCarryFarword, True, True)

        Next
        ' Rebinding is required here because Page_Load binds only on first load, so without it the
        ' grid would keep showing the old values.
        Call DataGridEmployeeTimeOffStatus()
    End Sub
End Class
