Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

#Region "Page Load"
#Region "Page load Main"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dtToday As Date
        If Session("ses_object_type") Is Nothing Then
            Response.Redirect("Login.aspx")
            Response.End()
        End If

        strTimesheetId = Request.QueryString("TimesheetId")
        strSource = Request.QueryString("Source")
        LoadTag()

        objWorkingDayType = Session("ses_objEmployee").WorkingDayType
        objTimesheetSetup = objTimesheetSetups.GetById(Session("ses_objEmployee").AccountId.ToString())


        ScriptManager.RegisterClientScriptBlock(Page, GetType(String), "setupResponsiveTables", "setupResponsiveTables();", True)
        Dim objTab As UserControl
        Dim tagMenu As MenuTag
        Dim objNavigation As NavigationTag
        Dim objMenu As UserControl
        Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
            Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" '2 Week
                Days = 14
        End Select
        GeneralPreferences = GeneralPreferencess.GetById(Session("ses_objEmployee").AccountId.ToString())
        If Not Page.IsPostBack Then
            objTab = Page.FindControl("tagNavigation")
            objNavigation = objTab
            With objNavigation
                .AddLink("Daily Timesheet", "Timesheet.aspx")
            End With
            objMenu = Page.FindControl("tagMenu")
            tagMenu = objMenu
            tagMenu.strMenuId = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"
            tagMenu.strMenuItem = "My Timesheet"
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
            DataGridEmployeeAttendance()
            FillStatusRadioList()
            AbsenceTypeDropDown()
            InitialValue()
        End If

        btnSaveDown.Attributes.Add("onclick", "return TimeComparison('" + txtAttendanceIn.ClientID + "','" + txtAttendanceOut.ClientID + "');")
        imgupdate.Attributes.Add("onclick", "return TimeComparison('" + txtAttendanceIn.ClientID + "','" + txtAttendanceOut.ClientID + "');")

        If Session("ses_objEmployee").IsEmployeeHaveRole("5159c39b-159f-458e-9ea2-e8eb529a728f") Then
            Dim strShownDate = labDate.Text
            dtToday = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            If strShownDate <> dtToday.ToShortDateString Then
                btnAdd.Visible = False
            End If
        End If
        MakingLabelsVisibilityFalse()
        UpdateDescription()
    End Sub
    Public Sub MakingLabelsVisibilityFalse()
        For i As Integer = 0 To Grd.Rows.Count - 1
            Dim Lbl_Warning As Label = CType(Grd.Rows(i).FindControl("lblWarning"), Label)
            Lbl_Warning.Visible = False
        Next
    End Sub
    Private Sub DateRange()
        Dim dtStartDay As Date
        Dim today As Date
        Dim difference As Integer

        If ViewState("startday") = Nothing Then
            today = CType(TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString, Date)
            Me.ViewState("today") = today
            difference = (today.DayOfWeek - GetStartDayOfWeek() + 7) Mod 7
            dtStartDay = today.AddDays(-difference)

            labDate.Text = ViewState("today")
            Me.ViewState("startday") = dtStartDay.ToShortDateString
            Me.ViewState("StartDateForLock") = dtStartDay.ToShortDateString
            Me.ViewState("EndDay") = dtStartDay.AddDays(6).ToShortDateString
            Select Case objWorkingDayType.TimesheetPeriodTypeId.ToString
                Case "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" '2 Week
                    Me.ViewState("EndDay") = dtStartDay.AddDays(13).ToShortDateString
            End Select
            CheckWorkingDay()
        Else
            If ViewState("btnSubmitUnSubmitDateFix") Is Nothing Then
                labDate.Text = ViewState("today")
            End If

        End If
        SetHeader()
        If objTimesheet IsNot Nothing Then
            If objTimesheet.StatusId.ToString() = "35dcbd01-8b93-4cfa-9039-8d38370c869a" Or objTimesheet.StatusId.ToString() = "8acad98c-b189-40fc-9448-625495d14b75" Then
                If CType(ViewState("startday"), Date) <= TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString And Date.Compare(TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue)).ToShortDateString, ViewState("EndDay")) <= 0 Then
                    btnStartTimer.Visible = True
                Else
                    btnStartTimer.Visible = False
                End If
            Else
                btnStartTimer.Visible = False
            End If
        End If

    End Sub

    ''what is StartDay of week setup in data base
    Function GetStartDayOfWeek() As Integer
        Dim weekStartFrom As Integer = 0
        Select Case objWorkingDayType.WeekStartDayId.ToString
            Case "58d58796-91ba-4506-acf0-491a3f1e8818" 'Monday
                weekStartFrom = 1
            Case "804d2366-7fa4-4b1e-936f-a94d99ed35bd" 'Tuesday
                weekStartFrom = 2
            Case "7e3574d5-58ca-4bc8-bd76-2a34f01b97cf" 'Wednesday
                weekStartFrom = 3
            Case "8462fa2a-34f3-49a8-a43f-db382cbb5965" 'Thursday
                weekStartFrom = 4
            Case "aad6fe0f-8261-4678-b75f-e7c7957f1974" 'Friday
                weekStartFrom = 5
            Case "276ffcc1-8446-48d3-a8cb-9d4c061bfa11" 'Saturday
                weekStartFrom = 6
            Case "9c4fb23f-1d80-40be-ba4b-0a6875f0e194" 'Sunday
                weekStartFrom = 0
        End Select
        Return weekStartFrom
    End Function

#End Region


#End Region


End Class
