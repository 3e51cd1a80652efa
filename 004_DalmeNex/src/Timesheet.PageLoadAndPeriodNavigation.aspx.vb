Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class Timesheet
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strTimesheetId = Request.QueryString("TimesheetId")
        strSource = Request.QueryString("Source")
        LoadTag()

        objWorkingDayType = Session("ses_objEmployee").WorkingDayType

        objTimesheetSetup = objTimesheetSetups.GetById(Session("ses_objEmployee").AccountId.ToString)

        If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
            columnLimit = 18
            days = 14
        End If

        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString)

        If Not (IsPostBack) Then
            Grd.PageSize = GeneralPreferences.PageSize.Size
            Dim objUserNavigationTag As NavigationTag
            objUserNavigationTag = CType(Page.FindControl("tagNavigation"), NavigationTag)
            With objUserNavigationTag
                .AddLink("Timesheet", "Timesheet.aspx")
            End With
            Dim tagMenu As MenuTag
            tagMenu = CType(Page.FindControl("tagMenu"), MenuTag)
            With tagMenu
                .strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
                .strMenuItem = "My Timesheet"
            End With

            If strTimesheetId IsNot Nothing Then
                objTimesheet = objTimesheets.GetById(strTimesheetId)
                If objTimesheet.AccountId <> New Guid(Session("ses_objEmployee").AccountId.ToString) Then
                    Response.Write("You are not authorized to view this page.")
                    Response.End()
                End If
                Me.ViewState("startday") = objTimesheet.StartDate.ToShortDateString
                Me.ViewState("EndDay") = objTimesheet.EndDate.ToShortDateString
                Me.ViewState("TimesheetId") = strTimesheetId
            End If

            FillTimesheetStatusRadioList()
            EmployeeDropDown()
            If Not Session("ses_objEmployee").IsEmployeeHaveRole("afd634e4-7d2e-4ed2-b74b-e15bb2f4e845", "40660cae-ea8f-420c-966f-eb0d1eb4a023") Then
                ddEmployee.Enabled = False
            End If
            DateRange()
        End If
        btnCopy.Attributes("onclick") = "javascript:return confirm('Are you sure to copy specified week data in current week? All your existing data in current week will be deleted by this action.')"
        txtTotalHours.Enabled = False


        labCopyDate.Visible = False
        'copy label
        labCopyDate.Text = "Copy Date required"
        MakingLabelsVisibilityFalse()
        UpdateDescription()
    End Sub

    Sub MakingLabelsVisibilityFalse()
        Dim i As Integer
        For i = 0 To Grd.Rows.Count - 3
            Dim lblWarning As Label = CType(Grd.Rows(i).FindControl("lblWarning"), Label)
            lblWarning.Visible = False
        Next
    End Sub


    Private Sub DateRange()
        Dim startDate As Date
        Dim NumberOfDays As Integer
        Dim employeeTodayLocalTime As DateTime = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Dim todayDate As Date = CDate(employeeTodayLocalTime.ToShortDateString)
        NumberOfDays = (CInt(todayDate.DayOfWeek) - GetStartDayOfWeek() + 7) Mod 7
        startDate = todayDate.AddDays(-NumberOfDays)
        Me.ViewState("StartDateForLock") = startDate.ToShortDateString
        If Me.ViewState("startday") = Nothing Then

            labDate.Text = startDate.ToShortDateString & " - " & startDate.AddDays(6).ToShortDateString
            Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
                Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd"
                    labDate.Text = startDate.ToShortDateString & " - " & startDate.AddDays(13).ToShortDateString
            End Select

            Me.ViewState("startday") = startDate.ToShortDateString
            Me.ViewState("EndDay") = startDate.AddDays(6).ToShortDateString

            Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
                Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd"
                    Me.ViewState("EndDay") = startDate.AddDays(13).ToShortDateString
            End Select

        Else

            labDate.Text = Me.ViewState("startday") & " - " & Me.ViewState("EndDay")

        End If
        SetHeader()
        If Not objTimesheet Is Nothing Then
            If objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                If (CType(Me.ViewState("startday"), Date) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString)) And (CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CType(Me.ViewState("EndDay"), Date)) Then
                    btnStartTimer.Visible = True
                Else
                    btnStartTimer.Visible = False
                End If
            Else
                btnStartTimer.Visible = False
            End If

        End If
    End Sub

    Function GetStartDayOfWeek() As Integer
        Dim startDayOfWeek As Integer = 0
        Select Case objWorkingDayType.WeekStartDayId.ToString
            Case "58d58796-91ba-4506-acf0-491a3f1e8818"
                startDayOfWeek = 1
            Case "804d2366-7fa4-4b1e-936f-a94d99ed35bd"
                startDayOfWeek = 2
            Case "7e3574d5-58ca-4bc8-bd76-2a34f01b97cf"
                startDayOfWeek = 3
            Case "8462fa2a-34f3-49a8-a43f-db382cbb5965"
                startDayOfWeek = 4
            Case "aad6fe0f-8261-4678-b75f-e7c7957f1974"
                startDayOfWeek = 5
            Case "276ffcc1-8446-48d3-a8cb-9d4c061bfa11"
                startDayOfWeek = 6
            Case "9c4fb23f-1d80-40be-ba4b-0a6875f0e194"
                startDayOfWeek = 0
        End Select
        Return startDayOfWeek
    End Function

    Private Sub imgNext_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgNext.Click
        If (Not (Me.ViewState("startday") = Nothing)) Then
            Dim strSelectedEmployeeId As String = ddEmployee.SelectedValue
            ClearValue(True)
            FillTimesheetStatusRadioList()
            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "08098381-335f-4a03-b224-e7a19e1d6aa0" Then
                labDate.Text = CDate(Me.ViewState("startday")).AddDays(7).ToShortDateString & " - " & CDate(Me.ViewState("EndDay")).AddDays(7).ToShortDateString
                Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(7).ToShortDateString
                Me.ViewState("EndDay") = CDate(Me.ViewState("EndDay")).AddDays(7).ToShortDateString
                Me.ViewState("TimesheetId") = Nothing
            ElseIf objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                labDate.Text = CDate(Me.ViewState("startday")).AddDays(14).ToShortDateString & " - " & CDate(Me.ViewState("EndDay")).AddDays(14).ToShortDateString
                Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(14).ToShortDateString
                Me.ViewState("EndDay") = CDate(Me.ViewState("EndDay")).AddDays(14).ToShortDateString
                Me.ViewState("TimesheetId") = Nothing
            End If
            SetHeader()
            If Not objTimesheet Is Nothing Then

                If objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                    If (CDate(Me.ViewState("startday")) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString)) And (CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CType(Me.ViewState("EndDay"), Date)) Then
                        btnStartTimer.Visible = True
                    Else
                        btnStartTimer.Visible = False
                    End If
                Else
                    btnStartTimer.Visible = False
                End If

            End If
            ddEmployee.SelectedValue = strSelectedEmployeeId

            If Not objWorkingDayType.LockAllNextTimesheets Then
                If objWorkingDayType.LockAllPeriodExceptNext <> 0 Then
                    Dim d As Date = CDate(Me.ViewState("StartDateForLock").ToString)
                    Dim periodTomake As Integer
                    periodTomake = objWorkingDayType.LockAllPeriodExceptNext * 7
                    Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
                        Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd"
                            periodTomake = objWorkingDayType.LockAllPeriodExceptNext * 14

                    End Select

                    If CDate(Me.ViewState("startday").ToString) > d.AddDays(periodTomake) Then
                        Grd.Enabled = False
                        btnAudit.Enabled = False
                        btnDelete.Enabled = False
                        btnSave.Enabled = False
                        btnSaveDown.Enabled = False
                        btnSubmit.Enabled = False
                        btnSubmitDown.Enabled = False
                        btnUnSubmit.Enabled = False
                        btnUnSubmitDown.Enabled = False
                        btnAddRow.Enabled = False
                    Else
                        Grd.Enabled = True
                        btnAudit.Enabled = True
                        btnDelete.Enabled = True
                        btnSave.Enabled = True
                        btnSaveDown.Enabled = True
                        btnSubmit.Enabled = True
                        btnSubmitDown.Enabled = True
                        btnUnSubmit.Enabled = True
                        btnUnSubmitDown.Enabled = True
                        btnAddRow.Enabled = True
                    End If
                End If

            Else
                If CDate(Me.ViewState("startday").ToString) > CDate(Me.ViewState("StartDateForLock").ToString) Then

                    Grd.Enabled = False
                    btnAudit.Enabled = False
                    btnDelete.Enabled = False
                    btnSave.Enabled = False
                    btnSaveDown.Enabled = False
                    btnSubmit.Enabled = False
                    btnSubmitDown.Enabled = False
                    btnUnSubmit.Enabled = False
                    btnUnSubmitDown.Enabled = False
                    btnAddRow.Enabled = False
                Else
                    Grd.Enabled = True
                    btnAudit.Enabled = True
                    btnDelete.Enabled = True
                    btnSave.Enabled = True
                    btnSaveDown.Enabled = True
                    btnSubmit.Enabled = True
                    btnSubmitDown.Enabled = True
                    btnUnSubmit.Enabled = True
                    btnUnSubmitDown.Enabled = True
                    btnAddRow.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub imgPrev_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgPrev.Click
        If (Not (Me.ViewState("startday") = Nothing)) Then
            Dim strSelectedEmployeeId As String = ddEmployee.SelectedValue
            ClearValue(True)
            FillTimesheetStatusRadioList()
            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "08098381-335f-4a03-b224-e7a19e1d6aa0" Then
                labDate.Text = CDate(Me.ViewState("startday")).AddDays(-7).ToShortDateString & " - " & CDate(Me.ViewState("EndDay")).AddDays(-7).ToShortDateString
                Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(-7).ToShortDateString
                Me.ViewState("EndDay") = CDate(Me.ViewState("EndDay")).AddDays(-7).ToShortDateString

            ElseIf objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                labDate.Text = CDate(Me.ViewState("startday")).AddDays(-14).ToShortDateString & " - " & CDate(Me.ViewState("EndDay")).AddDays(-14).ToShortDateString
                Me.ViewState("startday") = CDate(Me.ViewState("startday")).AddDays(-14).ToShortDateString
                Me.ViewState("EndDay") = CDate(Me.ViewState("EndDay")).AddDays(-14).ToShortDateString
            End If
            Me.ViewState("TimesheetId") = Nothing
            SetHeader()

            If Not objTimesheet Is Nothing Then

                If objTimesheet.StatusId.ToString = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString = "8acad98c-b189-40fc-9448-625495d14b75" Then
                    If (CDate(Me.ViewState("startday")) <= CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString)) And (CDate(TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString) <= CType(Me.ViewState("EndDay"), Date)) Then
                        btnStartTimer.Visible = True
                    Else
                        btnStartTimer.Visible = False
                    End If
                Else
                    btnStartTimer.Visible = False
                End If

            End If

            ddEmployee.SelectedValue = strSelectedEmployeeId

            If Not objWorkingDayType.LockAllPreviousTimesheets Then
                If objWorkingDayType.LockAllPeriodExceptPrevious <> 0 Then
                    Dim d As Date = CDate(Me.ViewState("StartDateForLock").ToString)
                    Dim periodTomake As Integer
                    periodTomake = objWorkingDayType.LockAllPeriodExceptPrevious * 7

                    Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
                        Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd"
                            periodTomake = objWorkingDayType.LockAllPeriodExceptPrevious * 14

                    End Select
                    If CDate(Me.ViewState("startday").ToString) < d.AddDays(-1 * periodTomake) Then
                        Grd.Enabled = False
                        btnAudit.Enabled = False
                        btnDelete.Enabled = False
                        btnSave.Enabled = False
                        btnSaveDown.Enabled = False
                        btnSubmit.Enabled = False
                        btnSubmitDown.Enabled = False
                        btnUnSubmit.Enabled = False
                        btnUnSubmitDown.Enabled = False
                        btnAddRow.Enabled = False
                    Else
                        Grd.Enabled = True
                        btnAudit.Enabled = True
                        btnDelete.Enabled = True
                        btnSave.Enabled = True
                        btnSaveDown.Enabled = True
                        btnSubmit.Enabled = True
                        btnSubmitDown.Enabled = True
                        btnUnSubmit.Enabled = True
                        btnUnSubmitDown.Enabled = True
                        btnAddRow.Enabled = True
                    End If

                End If

            Else
                If CDate(Me.ViewState("startday").ToString) < CDate(Me.ViewState("StartDateForLock").ToString) Then
                    Grd.Enabled = False
                    btnAudit.Enabled = False
                    btnDelete.Enabled = False
                    btnSave.Enabled = False
                    btnSaveDown.Enabled = False
                    btnSubmit.Enabled = False
                    btnSubmitDown.Enabled = False
                    btnUnSubmit.Enabled = False
                    btnUnSubmitDown.Enabled = False
                    btnAddRow.Enabled = False
                Else
                    Grd.Enabled = True
                    btnAudit.Enabled = True
                    btnDelete.Enabled = True
                    btnSave.Enabled = True
                    btnSaveDown.Enabled = True
                    btnSubmit.Enabled = True
                    btnSubmitDown.Enabled = True
                    btnUnSubmit.Enabled = True
                    btnUnSubmitDown.Enabled = True
                    btnAddRow.Enabled = True
                End If
            End If

        End If
    End Sub


    Private Sub SetHeader()
        If (Not (Me.ViewState("startday") = Nothing)) Then
            Dim startDate As DateTime
            Dim j As Integer
            Dim i As Integer = 5
            j = 0
            startDate = CDate(Me.ViewState("startday"))

            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "08098381-335f-4a03-b224-e7a19e1d6aa0" Or objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then


                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))


            End If

            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then

                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))
                i = i + 1
                j = j + 1
                Grd.Columns(i).HeaderText = HeaderDate(startDate.AddDays(j))


            End If

            DataGrid()

            If objTimesheetSetup.UseGeoMap Then
                ScriptManager.RegisterStartupScript(Me, GetType(Page), "AssigningGeoCoordinates", "AssigningGeoCoordinates();", True)

            End If

            If Me.ViewState("TimesheetId") Is Nothing Then
                txtTimeEntryDate.Text = Now.ToShortDateString
            End If

        End If
    End Sub


End Class
