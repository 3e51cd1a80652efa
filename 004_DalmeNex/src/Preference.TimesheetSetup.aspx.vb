' Loads, edits and saves one account's timesheet preferences, and saves its expense preferences,
' as part of the Preference page. Each `*DropDown` method fills a list from a TTS lookup
' collection, with item text chosen by the session culture. `SetValueTimesheetSetup` fetches the
' setup by the session employee's AccountId, copies it into the controls and selects list entries
' through the matching `Set*Dropdown` methods, which only search items already bound. A save click
' reloads the record, copies the controls back through `GetValuseTimesheetSetup`, saves it and
' marks its section active. Failures are stored in session under `ses_objException` and the
' request moves to `ErrorPage.aspx`.
#Region "Option Statements"

Option Explicit On

#End Region

#Region "Imports Statements"

Imports TTS

#End Region

'################################################################################
'                       Partial Class Preference
'################################################################################
'
Partial Public Class Preference
    Inherits System.Web.UI.Page
#Region "Save Object Method"


    ''' <summary>
    ''' Persists whatever `objExpenseSetup` currently holds, so the caller must have filled it from
    ''' the page first. Only `TTS.TSException` is turned into the error-page redirect; any other
    ''' exception type leaves this method unhandled.
    ''' </summary>
    Private Sub SaveValuesExpenseSetup()
        Try
            Me.objExpenseSetups.Save(Me.objExpenseSetup, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try
    End Sub

#End Region
#Region "Button Click Method"
    ''' <summary>
    ''' Saves the expense section in a fixed order: reload the stored record, overwrite it with the
    ''' control values, save it, then show the confirmation label and mark the section active.
    ''' </summary>
    Private Sub ButExpenseSetup_Click(sender As Object, e As System.EventArgs) Handles ButExpenseSetup.Click

        Try
            ' The record is fetched fresh on every click rather than reused from an earlier
            ' request, so the save works on the current stored row for the session employee's
            ' account. If the lookup throws, `Response.Redirect` ends the response and the later
            ' steps do not run.
            Me.objExpenseSetup = Me.objExpenseSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' Must come after the reload above, otherwise the page values would be copied onto an
        ' object that the reload then replaces.
        Me.GetValuseExpenseSetup(True)
        Me.SaveValuesExpenseSetup()
        Me.LabExpenseSetup.Visible = True
        ' Exactly one of the eight section flags ends up holding "active", here the expense one;
        ' every other flag is cleared so no earlier section stays marked.
        strActiveOrganization = ""
        strActiveGeneralPreferences = ""
        strActiveInvoiceSetup = ""
        strActiveTaskSetup = ""
        strActiveProjectSetup = ""
        strActiveTimeOffSetup = ""
        strActiveExpenseSetup = "active"
        strActiveTimesheetSetup = ""

    End Sub
#End Region
#Region "Timesheet Setup Actions"

    ''' <summary>
    ''' Binds the hours-format list to every entry returned by the lookup, using each entry's
    ''' `TimeEntryHoursFormatId` as the item value. The remaining `*DropDown` methods below follow
    ''' the same steps for their own lookup types.
    ''' </summary>
    Private Sub TimeEntryHoursFormatDropDown()
        Dim objTimeEntryHoursFormats As New TTS.TimeEntryHoursFormats
        Dim collTimeEntryHoursFormat As New ArrayList

        Try
            collTimeEntryHoursFormat = objTimeEntryHoursFormats.GetTimeEntryHoursFormats("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddTimeEntryHoursFormat.DataSource = collTimeEntryHoursFormat
        Me.ddTimeEntryHoursFormat.DataValueField = "TimeEntryHoursFormatId"
        ' Only "en-US" and "ru-RU" choose a text column: `Name` or `ruName`. For any other culture
        ' this method does not set `DataTextField` before binding.
        If Session("ses_Language_Culture") = "en-US" Then
            Me.ddTimeEntryHoursFormat.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            Me.ddTimeEntryHoursFormat.DataTextField = "ruName"
        End If
        Me.ddTimeEntryHoursFormat.DataBind()

    End Sub
    ''' <summary>
    ''' Selects the list item whose value equals the stored hours-format id, compared as text. For
    ''' example, if the stored id renders as "x" and the item values are "a", "x", "b", index 1 is
    ''' selected and the search stops. If nothing matches, the current selection is left as it is.
    ''' </summary>
    Private Sub SetTimeEntryHoursFormatDropdown()
        Dim i As Integer
        ' An AccountId equal to Nothing (the empty Guid) means the loaded setup carries no
        ' account, so no stored choice is applied and the list keeps its default selection.
        If Not Me.objTimesheetSetup.AccountId = Nothing Then
            For i = 0 To Me.ddTimeEntryHoursFormat.Items.Count - 1
                If Me.objTimesheetSetup.TimeEntryHoursFormatId.ToString = Me.ddTimeEntryHoursFormat.Items(i).Value Then
                    Me.ddTimeEntryHoursFormat.SelectedIndex = i
                    Me.ddTimeEntryHoursFormat.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same fill pattern as the hours-format list, keyed by `TimeEntryClockFormatId`, with the
    ''' culture deciding between `Name` and `ruName`.
    ''' </summary>
    Private Sub TimeEntryClockFormatDropDown()
        Dim objTimeEntryClockFormats As New TTS.TimeEntryClockFormats
        Dim collTimeEntryClockFormat As New ArrayList

        Try
            collTimeEntryClockFormat = objTimeEntryClockFormats.GetTimeEntryClockFormats("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddTimeEntryClockFormat.DataSource = collTimeEntryClockFormat
        Me.ddTimeEntryClockFormat.DataValueField = "TimeEntryClockFormatId"
        If Session("ses_Language_Culture") = "en-US" Then
            Me.ddTimeEntryClockFormat.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            Me.ddTimeEntryClockFormat.DataTextField = "ruName"
        End If
        Me.ddTimeEntryClockFormat.DataBind()

    End Sub
    ''' <summary>
    ''' Same text match as `SetTimeEntryHoursFormatDropdown`, against `TimeEntryClockFormatId`; it
    ''' is skipped when the setup has an empty AccountId and makes no change when no item matches.
    ''' </summary>
    Private Sub SetTimeEntryClockFormatDropdown()
        Dim i As Integer
        If Not Me.objTimesheetSetup.AccountId = Nothing Then
            For i = 0 To Me.ddTimeEntryClockFormat.Items.Count - 1
                If Me.objTimesheetSetup.TimeEntryClockFormatId.ToString = Me.ddTimeEntryClockFormat.Items(i).Value Then
                    Me.ddTimeEntryClockFormat.SelectedIndex = i
                    Me.ddTimeEntryClockFormat.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the additional-task-information list with the same pattern, keyed by
    ''' `ShowAdditionalTaskInformationTypeinTimesheetId`.
    ''' </summary>
    Private Sub ShowAdditionalTaskInformationTypeinTimesheetDropDown()
        Dim objShowAdditionalTaskInformationTypeinTimesheets As New TTS.ShowAdditionalTaskInformationTypeinTimesheets
        Dim collShowAdditionalTaskInformationTypeinTimesheet As New ArrayList

        Try
            collShowAdditionalTaskInformationTypeinTimesheet = objShowAdditionalTaskInformationTypeinTimesheets.GetShowAdditionalTaskInformationTypeinTimesheets("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddShowAdditionalTaskInformationTypeinTimesheet.DataSource = collShowAdditionalTaskInformationTypeinTimesheet
        Me.ddShowAdditionalTaskInformationTypeinTimesheet.DataValueField = "ShowAdditionalTaskInformationTypeinTimesheetId"
        If Session("ses_Language_Culture") = "en-US" Then
            Me.ddShowAdditionalTaskInformationTypeinTimesheet.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            Me.ddShowAdditionalTaskInformationTypeinTimesheet.DataTextField = "ruName"
        End If
        Me.ddShowAdditionalTaskInformationTypeinTimesheet.DataBind()

    End Sub
    ''' <summary>
    ''' Selects the first item whose value text equals the stored additional-task-information id,
    ''' and only when the setup has a non-empty AccountId.
    ''' </summary>
    Private Sub SetShowAdditionalTaskInformationTypeinTimesheetDropdown()
        Dim i As Integer
        If Not Me.objTimesheetSetup.AccountId = Nothing Then
            For i = 0 To Me.ddShowAdditionalTaskInformationTypeinTimesheet.Items.Count - 1
                If Me.objTimesheetSetup.ShowAdditionalTaskInformationTypeinTimesheetId.ToString = Me.ddShowAdditionalTaskInformationTypeinTimesheet.Items(i).Value Then
                    Me.ddShowAdditionalTaskInformationTypeinTimesheet.SelectedIndex = i
                    Me.ddShowAdditionalTaskInformationTypeinTimesheet.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills the additional-project-information list with the same pattern, keyed by
    ''' `ShowAdditionalProjectInformationTypeinTimesheetId`.
    ''' </summary>
    Private Sub ShowAdditionalProjectInformationTypeinTimesheetDropDown()
        Dim objShowAdditionalProjectInformationTypeinTimesheets As New TTS.ShowAdditionalProjectInformationTypeinTimesheets
        Dim collShowAdditionalProjectInformationTypeinTimesheet As New ArrayList

        Try
            collShowAdditionalProjectInformationTypeinTimesheet = objShowAdditionalProjectInformationTypeinTimesheets.GetShowAdditionalProjectInformationTypeinTimesheets("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddShowAdditionalProjectInformationTypeinTimesheet.DataSource = collShowAdditionalProjectInformationTypeinTimesheet
        Me.ddShowAdditionalProjectInformationTypeinTimesheet.DataValueField = "ShowAdditionalProjectInformationTypeinTimesheetId"
        If Session("ses_Language_Culture") = "en-US" Then
            Me.ddShowAdditionalProjectInformationTypeinTimesheet.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            Me.ddShowAdditionalProjectInformationTypeinTimesheet.DataTextField = "ruName"
        End If
        Me.ddShowAdditionalProjectInformationTypeinTimesheet.DataBind()

    End Sub
    ''' <summary>
    ''' Selects the first item whose value text equals the stored additional-project-information id,
    ''' and only when the setup has a non-empty AccountId.
    ''' </summary>
    Private Sub SetShowAdditionalProjectInformationTypeinTimesheetDropdown()
        Dim i As Integer
        If Not Me.objTimesheetSetup.AccountId = Nothing Then
            For i = 0 To Me.ddShowAdditionalProjectInformationTypeinTimesheet.Items.Count - 1
                If Me.objTimesheetSetup.ShowAdditionalProjectInformationTypeinTimesheetId.ToString = Me.ddShowAdditionalProjectInformationTypeinTimesheet.Items(i).Value Then
                    Me.ddShowAdditionalProjectInformationTypeinTimesheet.SelectedIndex = i
                    Me.ddShowAdditionalProjectInformationTypeinTimesheet.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the time-entry-mode list with the same lookup-and-bind pattern, keyed by
    ''' `TimeEntryModeId`.
    ''' </summary>
    Private Sub TimeEntryModeDropDown()
        Dim objTimeEntryModes As New TTS.TimeEntryModes
        Dim collTimeEntryMode As New ArrayList

        Try
            collTimeEntryMode = objTimeEntryModes.GetTimeEntryModes("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddTimeEntryMode.DataSource = collTimeEntryMode
        Me.ddTimeEntryMode.DataValueField = "TimeEntryModeId"
        If Session("ses_Language_Culture") = "en-US" Then
            Me.ddTimeEntryMode.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            Me.ddTimeEntryMode.DataTextField = "ruName"
        End If
        Me.ddTimeEntryMode.DataBind()

    End Sub
    ''' <summary>
    ''' Selects the first item whose value text equals the stored time-entry-mode id, and only when
    ''' the setup has a non-empty AccountId.
    ''' </summary>
    Private Sub SetTimeEntryModeDropdown()
        Dim i As Integer
        If Not Me.objTimesheetSetup.AccountId = Nothing Then
            For i = 0 To Me.ddTimeEntryMode.Items.Count - 1
                If Me.objTimesheetSetup.TimeEntryModeId.ToString = Me.ddTimeEntryMode.Items(i).Value Then
                    Me.ddTimeEntryMode.SelectedIndex = i
                    Me.ddTimeEntryMode.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the sort-order list with the same pattern, keyed by `SortTimesheetById`.
    ''' </summary>
    Private Sub SortTimesheetByDropDown()
        Dim objSortTimesheetBys As New TTS.SortTimesheetBys
        Dim collSortTimesheetBy As New ArrayList

        Try
            collSortTimesheetBy = objSortTimesheetBys.GetSortTimesheetBys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddSortTimesheetBy.DataSource = collSortTimesheetBy
        Me.ddSortTimesheetBy.DataValueField = "SortTimesheetById"
        If Session("ses_Language_Culture") = "en-US" Then
            Me.ddSortTimesheetBy.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            Me.ddSortTimesheetBy.DataTextField = "ruName"
        End If
        Me.ddSortTimesheetBy.DataBind()

    End Sub
    ''' <summary>
    ''' Selects the first item whose value text equals the stored sort id, and only when the setup
    ''' has a non-empty AccountId.
    ''' </summary>
    Private Sub SetSortTimesheetByDropdown()
        Dim i As Integer
        If Not Me.objTimesheetSetup.AccountId = Nothing Then
            For i = 0 To Me.ddSortTimesheetBy.Items.Count - 1
                If Me.objTimesheetSetup.SortTimesheetById.ToString = Me.ddSortTimesheetBy.Items(i).Value Then
                    Me.ddSortTimesheetBy.SelectedIndex = i
                    Me.ddSortTimesheetBy.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the cost-center display list with the same pattern, keyed by
    ''' `ShowCostCenterInTimesheetById`.
    ''' </summary>
    Private Sub ShowCostCenterInTimesheetByDropDown()
        Dim objShowCostCenterInTimesheetBys As New TTS.ShowCostCenterInTimesheetBys
        Dim collShowCostCenterInTimesheetBy As New ArrayList

        Try
            collShowCostCenterInTimesheetBy = objShowCostCenterInTimesheetBys.GetShowCostCenterInTimesheetBys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        Me.ddShowCostCenterInTimesheetBy.DataSource = collShowCostCenterInTimesheetBy
        Me.ddShowCostCenterInTimesheetBy.DataValueField = "ShowCostCenterInTimesheetById"
        If Session("ses_Language_Culture") = "en-US" Then
            Me.ddShowCostCenterInTimesheetBy.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            Me.ddShowCostCenterInTimesheetBy.DataTextField = "ruName"
        End If
        Me.ddShowCostCenterInTimesheetBy.DataBind()

    End Sub
    ''' <summary>
    ''' Selects the first item whose value text equals the stored cost-center display id, and only
    ''' when the setup has a non-empty AccountId.
    ''' </summary>
    Private Sub SetShowCostCenterInTimesheetByDropdown()
        Dim i As Integer
        If Not Me.objTimesheetSetup.AccountId = Nothing Then
            For i = 0 To Me.ddShowCostCenterInTimesheetBy.Items.Count - 1
                If Me.objTimesheetSetup.ShowCostCenterInTimesheetById.ToString = Me.ddShowCostCenterInTimesheetBy.Items(i).Value Then
                    Me.ddShowCostCenterInTimesheetBy.SelectedIndex = i
                    Me.ddShowCostCenterInTimesheetBy.DataBind()
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

#Region "Timesheet Setup Customizations"

    ' set values to the page
    ' Gets the values from the database and fills the Page
    Private Sub SetValueTimesheetSetup()
        ' The setup is looked up by the AccountId of the employee held in session, so every user
        ' of one account sees and edits the same timesheet setup.
        Try
            Me.objTimesheetSetup = Me.objTimesheetSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        ' Each check box mirrors one boolean flag of the setup; `GetValuseTimesheetSetup` copies
        ' the same flags back in the same order.
        Me.chkShowClockStartEnd.Checked = Me.objTimesheetSetup.ShowClockStartEnd
        Me.chkShowClientinTimesheet.Checked = Me.objTimesheetSetup.ShowClientinTimesheet
        Me.chkShowDescriptioninWeekView.Checked = Me.objTimesheetSetup.ShowDescriptioninWeekView
        Me.chkShowCompletedProjectinTimesheet.Checked = Me.objTimesheetSetup.ShowCompletedProjectinTimesheet
        Me.chkShowCompletedTaskinTimeSheet.Checked = Me.objTimesheetSetup.ShowCompletedTaskinTimeSheet
        Me.chkShowWorkTypeinTimeSheet.Checked = Me.objTimesheetSetup.ShowWorkTypeinTimeSheet
        Me.chkShowCostCenterinTimeSheet.Checked = Me.objTimesheetSetup.ShowCostCenterinTimeSheet
        Me.chkShowTimeOffinTimesheet.Checked = Me.objTimesheetSetup.ShowTimeOffinTimesheet
        Me.chkShowCopyTimesheetButton.Checked = Me.objTimesheetSetup.ShowCopyTimesheetButton
        Me.chkShowCopyActivitiesButtonInTimesheet.Checked = Me.objTimesheetSetup.ShowCopyActivitiesButtonInTimesheet
        Me.chkEnableOfflineTimesheet.Checked = Me.objTimesheetSetup.EnableOfflineTimesheet
        Me.chkShowAllinApprovalPopup.Checked = Me.objTimesheetSetup.ShowAllinApprovalPopup
        Me.chkShowTaskPercentageInTimesheet.Checked = Me.objTimesheetSetup.ShowTaskPercentageInTimesheet
        Me.chkCalculateTaskPercentageAutomatically.Checked = Me.objTimesheetSetup.CalculateTaskPercentageAutomatically
        ' A count equal to Nothing (0 for a number) is shown as an empty box, and an empty box is
        ' saved back as 0. So a stored 0 opens blank, and saving a blank box stores 0 again.
        Me.txtNumberOfBlankRowsinTimesheet.Text = IIf(Me.objTimesheetSetup.NumberOfBlankRowsinTimesheet = Nothing, "", Me.objTimesheetSetup.NumberOfBlankRowsinTimesheet)
        Me.txtTimesheetPeriodsOverdue.Text = IIf(Me.objTimesheetSetup.TimesheetPeriodsOverdue = Nothing, "", Me.objTimesheetSetup.TimesheetPeriodsOverdue)

        ' These selections only search items that are already bound, so the lists must have been
        ' filled before this method runs; otherwise no match is found and nothing is selected.
        Me.SetTimeEntryHoursFormatDropdown()
        Me.SetTimeEntryClockFormatDropdown()
        Me.SetShowAdditionalTaskInformationTypeinTimesheetDropdown()
        Me.SetShowAdditionalProjectInformationTypeinTimesheetDropdown()
        Me.SetTimeEntryModeDropdown()
        Me.SetSortTimesheetByDropdown()
        Me.SetShowCostCenterInTimesheetByDropdown()

        ' The footer and map flag are filled after the lists are selected, and
        ' `GetValuseTimesheetSetup` reads them back last.
        Me.txtTimesheetPrintFooter.Text = Me.objTimesheetSetup.TimesheetPrintFooter.ToString
        Me.chckGeoMap.Checked = Me.objTimesheetSetup.UseGeoMap
    End Sub

    'Updates existing values Gets the Values from the page and Set the
    ' TimesheetSetup Object
    Private Sub GetValuseTimesheetSetup(Optional bEdit As Boolean = False)

        ' Decides between creating and updating before AccountId is assigned below. If the
        ' assignment came first, this test would always see an account and would never take the
        ' create branch. The create branch sets `TimesheetSetupId` to Nothing and fills the
        ' status, creator and creation date; the update branch only stamps the modifier and
        ' modification date.
        If Me.objTimesheetSetup.AccountId = Nothing Then
            objTimesheetSetup.TimesheetSetupId = Nothing
            objTimesheetSetup.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ' Server-local `Now` is converted into the employee's own time zone, looked up by the
            ' id stored on the session employee. An id the system does not know makes
            ' `FindSystemTimeZoneById` throw.
            Me.objTimesheetSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            Me.objTimesheetSetup.CreatedById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
            Me.objTimesheetSetup.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            Me.objTimesheetSetup.ModificationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            Me.objTimesheetSetup.ModifyById = New Guid(Session("ses_objEmployee").EmployeeId.ToString)
        End If
        ' Set on both branches, so after this method the setup always belongs to the session
        ' employee's account.
        Me.objTimesheetSetup.AccountId = New Guid(Session("ses_objEmployee").AccountId.ToString)

        Me.objTimesheetSetup.ShowClockStartEnd = Me.chkShowClockStartEnd.Checked
        Me.objTimesheetSetup.ShowClientinTimesheet = Me.chkShowClientinTimesheet.Checked
        Me.objTimesheetSetup.ShowDescriptioninWeekView = Me.chkShowDescriptioninWeekView.Checked
        Me.objTimesheetSetup.ShowCompletedProjectinTimesheet = Me.chkShowCompletedProjectinTimesheet.Checked
        Me.objTimesheetSetup.ShowCompletedTaskinTimeSheet = Me.chkShowCompletedTaskinTimeSheet.Checked
        Me.objTimesheetSetup.ShowWorkTypeinTimeSheet = Me.chkShowWorkTypeinTimeSheet.Checked
        Me.objTimesheetSetup.ShowCostCenterinTimeSheet = Me.chkShowCostCenterinTimeSheet.Checked
        Me.objTimesheetSetup.ShowTimeOffinTimesheet = Me.chkShowTimeOffinTimesheet.Checked
        Me.objTimesheetSetup.ShowCopyTimesheetButton = Me.chkShowCopyTimesheetButton.Checked
        Me.objTimesheetSetup.ShowCopyActivitiesButtonInTimesheet = Me.chkShowCopyActivitiesButtonInTimesheet.Checked
        Me.objTimesheetSetup.EnableOfflineTimesheet = Me.chkEnableOfflineTimesheet.Checked
        Me.objTimesheetSetup.ShowAllinApprovalPopup = Me.chkShowAllinApprovalPopup.Checked
        Me.objTimesheetSetup.ShowTaskPercentageInTimesheet = Me.chkShowTaskPercentageInTimesheet.Checked
        Me.objTimesheetSetup.CalculateTaskPercentageAutomatically = Me.chkCalculateTaskPercentageAutomatically.Checked
        ' An empty box is stored as 0, and text such as "5" is stored as 5. Text that cannot be
        ' converted to Integer makes `CType` throw, and nothing in this method catches it.
        Me.objTimesheetSetup.NumberOfBlankRowsinTimesheet = CType(IIf(Me.txtNumberOfBlankRowsinTimesheet.Text = "", 0, Me.txtNumberOfBlankRowsinTimesheet.Text), Integer)
        Me.objTimesheetSetup.TimesheetPeriodsOverdue = CType(IIf(Me.txtTimesheetPeriodsOverdue.Text = "", 0, Me.txtTimesheetPeriodsOverdue.Text), Integer)
        ' Each list's selected value is turned into the id field through `DropDownValue`,
        ' mirroring the seven `Set*Dropdown` calls used when the page is filled.
        Me.objTimesheetSetup.TimeEntryHoursFormatId = Me.DropDownValue(ddTimeEntryHoursFormat)
        Me.objTimesheetSetup.TimeEntryClockFormatId = Me.DropDownValue(ddTimeEntryClockFormat)
        Me.objTimesheetSetup.ShowAdditionalTaskInformationTypeinTimesheetId = Me.DropDownValue(ddShowAdditionalTaskInformationTypeinTimesheet)
        Me.objTimesheetSetup.ShowAdditionalProjectInformationTypeinTimesheetId = Me.DropDownValue(ddShowAdditionalProjectInformationTypeinTimesheet)
        Me.objTimesheetSetup.TimeEntryModeId = Me.DropDownValue(ddTimeEntryMode)
        Me.objTimesheetSetup.SortTimesheetById = Me.DropDownValue(ddSortTimesheetBy)
        Me.objTimesheetSetup.ShowCostCenterInTimesheetById = Me.DropDownValue(ddShowCostCenterInTimesheetBy)

        ' The footer text is stored exactly as typed, with no trimming or length check in this
        ' method.
        Me.objTimesheetSetup.TimesheetPrintFooter = Me.txtTimesheetPrintFooter.Text
        Me.objTimesheetSetup.UseGeoMap = Me.chckGeoMap.Checked

    End Sub

#End Region

#Region "Save Object Method"


    ''' <summary>
    ''' Saves `objTimesheetSetup` through its collection object. As in the expense save, only
    ''' `TTS.TSException` is caught and sent to the error page.
    ''' </summary>
    Private Sub SaveValuesTimesheetSetup()
        Try
            Me.objTimesheetSetups.Save(Me.objTimesheetSetup, False, True)
        Catch ex As TTS.TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")

        End Try
    End Sub

#End Region
#Region "Button Click Method"
    ''' <summary>
    ''' Saves the timesheet section: reload the stored record, overlay the control values, save it,
    ''' show the confirmation label and mark the section active.
    ''' </summary>
    Private Sub ButTimesheetSetup_Click(sender As Object, e As System.EventArgs) Handles ButTimesheetSetup.Click
        Try
            ' Reloading here means fields the page does not show keep their stored values, because
            ' only the control-backed fields are overwritten next.
            Me.objTimesheetSetup = Me.objTimesheetSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try
        ' The reload must come first so that `GetValuseTimesheetSetup` sees the stored AccountId
        ' and picks the update branch when a record exists.
        Me.GetValuseTimesheetSetup(True)
        Me.SaveValuesTimesheetSetup()
        Me.LabTimesheetSetup.Visible = True
        strActiveOrganization = ""
        strActiveGeneralPreferences = ""
        strActiveInvoiceSetup = ""
        strActiveTaskSetup = ""
        strActiveProjectSetup = ""
        strActiveTimeOffSetup = ""
        strActiveExpenseSetup = ""
        ' Only the timesheet flag is set to "active"; the seven others are cleared.
        strActiveTimesheetSetup = "active"

        ' When the page was opened with `timesheet=true` in the query string, the user is sent to
        ' `Timesheet.aspx` after the save, so the confirmation label is set but never shown.
        If Request.QueryString("timesheet") = "true" Then
            Response.Redirect("Timesheet.aspx")
        End If
    End Sub
#End Region

End Class
