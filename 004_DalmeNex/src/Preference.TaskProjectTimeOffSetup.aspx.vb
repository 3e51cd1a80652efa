' Loads, edits and saves the account-wide setup records behind the Preference page's invoice,
' task, project, time-off and expense sections. The shown sections load a record by the signed-in
' employee's AccountId from Session("ses_objEmployee") and copy its fields into checkboxes, text
' boxes and drop-downs; a GetValuse method copies the controls back and stamps creation or
' modification data, and a SaveValues method persists it. Each click handler re-reads the record,
' calls GetValuse and then SaveValues in that order, shows its label and marks its own section in
' the shared strActive fields. Drop-downs must be filled before their Set...Dropdown method can
' select the stored value. Load and save failures put the exception in Session("ses_objException")
' and redirect to ErrorPage.aspx.
#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.DataVisualization
Imports TTS
Imports System.Web.UI.HtmlControls
Imports System.Drawing
#End Region

Partial Class Preference
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Re-reads the invoice setup by account on every click, because page members such as
    ''' objInvoiceSetup start empty on each postback; the form values are then copied onto it and
    ''' saved.
    ''' </summary>
    Private Sub btnInvoiceSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInvoiceSetup.Click
        Try
            objInvoiceSetup = objInvoiceSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            ' The exception travels to the error page through the session; Response.Redirect with
            ' one argument ends the response, so the steps after the Try do not run on failure.
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        GetValuseInvoiceSetup(True)
        SaveValuesInvoiceSetup()

        LabInvoiceSetup.Visible = True

        ' After each handler exactly one of the eight strActive fields holds "active", naming the
        ' section just saved; every handler clears all eight so an earlier choice cannot linger.
        strActiveOrganization = ""
        strActiveGeneralPreferences = ""
        strActiveInvoiceSetup = "active"
        strActiveTaskSetup = ""
        strActiveProjectSetup = ""
        strActiveTimeOffSetup = ""
        strActiveExpenseSetup = ""
        strActiveTimesheetSetup = ""
    End Sub

#Region "Task Setup"


    ''' <summary>
    ''' Fills ddSortTaskBy from GetSortTaskBys("", ""), with SortTaskById as the item value. Only
    ''' en-US picks Name and only ru-RU picks ruName as the text field; any other culture leaves
    ''' DataTextField as it stood. Must run before SetSortTaskByDropdown, which searches these
    ''' items.
    ''' </summary>
    Private Sub SortTaskByDropDown()
        Dim SortTaskBys As New SortTaskBys
        Dim searchedSortTaskBys As New ArrayList

        Try
            searchedSortTaskBys = SortTaskBys.GetSortTaskBys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


        ddSortTaskBy.DataSource = searchedSortTaskBys
        ddSortTaskBy.DataValueField = "SortTaskById"
        If Session("ses_Language_Culture") = "en-US" Then
            ddSortTaskBy.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddSortTaskBy.DataTextField = "ruName"
        End If

        ddSortTaskBy.DataBind()

    End Sub

    ''' <summary>
    ''' Selects the item whose Value equals the stored SortTaskById as text, e.g. a match at the
    ''' third item sets SelectedIndex 2 and stops the loop. With no match the selection is left
    ''' unchanged.
    ''' </summary>
    Private Sub SetSortTaskByDropdown()


        Dim index As Integer


        ' An AccountId equal to Nothing (the type's default) marks a record with nothing stored
        ' for the account, so there is no saved choice to select.
        If Not objTaskSetup.AccountId = Nothing Then

            For index = 0 To ddSortTaskBy.Items.Count - 1
                If (objTaskSetup.SortTaskById.ToString = ddSortTaskBy.Items(index).Value) Then
                    ddSortTaskBy.SelectedIndex = index
                    ddSortTaskBy.DataBind()
                    Exit For
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Loads the account's task setup into objTaskSetup and the checkboxes; SetSortTaskByDropdown
    ''' then reads that same objTaskSetup, so the load must come first.
    ''' </summary>
    Private Sub SetValueTaskSetup()

        Try
            objTaskSetup = objTaskSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        chkShowProjectNameInTask.Checked = objTaskSetup.ShowProjectNameInTask

        chkShowClientNameInTask.Checked = objTaskSetup.ShowClientNameInTask

        SetSortTaskByDropdown()

    End Sub

    ''' <summary>
    ''' Copies the task controls onto objTaskSetup. The new-or-existing choice depends only on the
    ''' AccountId as loaded: a new record gets a cleared TaskSetupId, a fixed StatusId and creation
    ''' stamps, an existing one gets modification stamps.
    ''' </summary>
    Private Sub GetValuseTaskSetup(Optional ByVal bEdit As Boolean = False)

        If objTaskSetup.AccountId = Nothing Then
            objTaskSetup.TaskSetupId = Nothing
            objTaskSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            ' Now() is server local time and ConvertTime shifts it into the employee's zone, e.g.
            ' 09:00 on a UTC server becomes 12:00 for a UTC+3 zone. FindSystemTimeZoneById throws
            ' if the stored zone id is unknown to the system.
            objTaskSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            ' The id is parsed from its text form, so a value that is not a valid GUID raises a
            ' FormatException here.
            objTaskSetup.CreatedById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)
            objTaskSetup.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            objTaskSetup.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTaskSetup.ModifyById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)

        End If

        ' AccountId is assigned only after the branch above, because the branch tests the loaded
        ' value; setting it first would make every record look already stored.
        objTaskSetup.AccountId = System.Guid.Parse(Session("ses_objEmployee").AccountId.ToString)

        objTaskSetup.ShowProjectNameInTask = chkShowProjectNameInTask.Checked
        objTaskSetup.ShowClientNameInTask = chkShowClientNameInTask.Checked

        ' The sort choice is taken from the selected list item through DropDownValue, so
        ' ddSortTaskBy must have been bound.
        objTaskSetup.SortTaskById = DropDownValue(ddSortTaskBy)

    End Sub

    ''' <summary>
    ''' Only TSException is caught and redirected; any other exception type from Save passes up to
    ''' the caller.
    ''' </summary>
    Private Sub SaveValuesTaskSetup()

        Try
            objTaskSetups.Save(objTaskSetup, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same cycle as the invoice handler: re-read by account, copy the controls on, save, show
    ''' LabTaskSetup and flag the task section.
    ''' </summary>
    Private Sub BtnTaskSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnTaskSetup.Click

        Try
            objTaskSetup = objTaskSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        GetValuseTaskSetup(True)
        SaveValuesTaskSetup()

        LabTaskSetup.Visible = True

        strActiveOrganization = ""
        strActiveGeneralPreferences = ""
        strActiveInvoiceSetup = ""
        strActiveTaskSetup = "active"
        strActiveProjectSetup = ""
        strActiveTimeOffSetup = ""
        strActiveExpenseSetup = ""
        strActiveTimesheetSetup = ""
    End Sub
#End Region

#Region "Project Setup"

    ''' <summary>
    ''' Loads the account's project setup into objProjectSetup and shows its seven flags and the
    ''' project code prefix.
    ''' </summary>
    Private Sub SetValueProjectSetup()

        Try
            objProjectSetup = objProjectSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        chkAutoGenerateProjectCode.Checked = objProjectSetup.AutoGenerateProjectCode
        chkShowCompletedProjectInProjectList.Checked = objProjectSetup.ShowCompletedProjectInProjectList
        chkShowClientDepartmentInProject.Checked = objProjectSetup.ShowClientDepartmentInProject
        chkIncludeCurrentYearInProjectCode.Checked = objProjectSetup.IncludeCurrentYearInProjectCode
        chkAutomaticallyIncludeAdministratorInProjectTeam.Checked = objProjectSetup.AutomaticallyIncludeAdministratorInProjectTeam
        chkShowDisableProjectInReport.Checked = objProjectSetup.ShowDisableProjectInReport
        chkProjectTemplateMandatory.Checked = objProjectSetup.ProjectTemplateMandatory

        txtProjectCodePrefix.Text = objProjectSetup.ProjectCodePrefix.ToString
    End Sub
    ''' <summary>
    ''' Copies the project controls onto objProjectSetup, stamping creation data when the loaded
    ''' AccountId is Nothing and modification data otherwise, as the task section does.
    ''' </summary>
    Private Sub GetValuseProjectSetup(Optional ByVal bEdit As Boolean = False)

        If objProjectSetup.AccountId = Nothing Then
            objProjectSetup.ProjectSetupId = Nothing
            objProjectSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objProjectSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectSetup.CreatedById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)
            objProjectSetup.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            objProjectSetup.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objProjectSetup.ModifyById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)

        End If

        ' Set after the new-or-existing test for the same reason as in the task section.
        objProjectSetup.AccountId = System.Guid.Parse(Session("ses_objEmployee").AccountId.ToString)

        objProjectSetup.AutoGenerateProjectCode = chkAutoGenerateProjectCode.Checked
        objProjectSetup.ShowCompletedProjectInProjectList = chkShowCompletedProjectInProjectList.Checked
        objProjectSetup.ShowClientDepartmentInProject = chkShowClientDepartmentInProject.Checked
        objProjectSetup.IncludeCurrentYearInProjectCode = chkIncludeCurrentYearInProjectCode.Checked
        objProjectSetup.AutomaticallyIncludeAdministratorInProjectTeam = chkAutomaticallyIncludeAdministratorInProjectTeam.Checked
        objProjectSetup.ShowDisableProjectInReport = chkShowDisableProjectInReport.Checked
        objProjectSetup.ProjectTemplateMandatory = chkProjectTemplateMandatory.Checked

        objProjectSetup.ProjectCodePrefix = txtProjectCodePrefix.Text

    End Sub

    ''' <summary>
    ''' Only TSException is redirected to the error page; other exceptions propagate.
    ''' </summary>
    Private Sub SaveValuesProjectSetup()

        Try
            objProjectSetups.Save(objProjectSetup, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads, copies, saves, then shows LabProjectSetup and marks the project section active.
    ''' </summary>
    Private Sub BtnProjectSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnProjectSetup.Click

        Try
            objProjectSetup = objProjectSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        GetValuseProjectSetup(True)
        SaveValuesProjectSetup()

        LabProjectSetup.Visible = True

        strActiveOrganization = ""
        strActiveGeneralPreferences = ""
        strActiveInvoiceSetup = ""
        strActiveTaskSetup = ""
        strActiveProjectSetup = "active"
        strActiveTimeOffSetup = ""
        strActiveExpenseSetup = ""
        strActiveTimesheetSetup = ""
    End Sub

#End Region

#Region "Time Off Setup"

    ''' <summary>
    ''' Fills ddShowTimeOffType from GetShowTimeOffTypesBys("", "") with ShowTimeOffTypesById as the
    ''' value; the text field follows the same en-US / ru-RU rule as the task sort list. Must run
    ''' before SetShowTimeOffTypeDropdown.
    ''' </summary>
    Private Sub ShowTimeOffTypeDropDown()
        Dim ShowTimeOffTypesBys As New ShowTimeOffTypesBys
        Dim searchedShowTimeOffTypesBys As New ArrayList

        Try
            searchedShowTimeOffTypesBys = ShowTimeOffTypesBys.GetShowTimeOffTypesBys("", "")
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try


        ddShowTimeOffType.DataSource = searchedShowTimeOffTypesBys
        ddShowTimeOffType.DataValueField = "ShowTimeOffTypesById"
        If Session("ses_Language_Culture") = "en-US" Then
            ddShowTimeOffType.DataTextField = "Name"
        ElseIf Session("ses_Language_Culture") = "ru-RU" Then
            ddShowTimeOffType.DataTextField = "ruName"
        End If

        ddShowTimeOffType.DataBind()

    End Sub

    ''' <summary>
    ''' Selects the item whose Value matches the stored ShowTimeOffTypeId as text; skipped when the
    ''' record has no AccountId, and unchanged when nothing matches.
    ''' </summary>
    Private Sub SetShowTimeOffTypeDropdown()


        Dim index As Integer


        If Not objTimeOffSetup.AccountId = Nothing Then

            For index = 0 To ddShowTimeOffType.Items.Count - 1
                If (objTimeOffSetup.ShowTimeOffTypeId.ToString = ddShowTimeOffType.Items(index).Value) Then
                    ddShowTimeOffType.SelectedIndex = index
                    ddShowTimeOffType.DataBind()
                    Exit For
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Loads the time-off setup into objTimeOffSetup, which SetShowTimeOffTypeDropdown reads, so
    ''' the order of these steps matters.
    ''' </summary>
    Private Sub SetValueTimeOffSetup()

        Try
            objTimeOffSetup = objTimeOffSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        chkShowProjectForTimeOff.Checked = objTimeOffSetup.ShowProjectForTimeOff

        SetShowTimeOffTypeDropdown()

    End Sub

    ''' <summary>
    ''' Copies the time-off controls onto objTimeOffSetup, with creation stamps for a record whose
    ''' loaded AccountId is Nothing and modification stamps otherwise.
    ''' </summary>
    Private Sub GetValuseTimeOffSetup(Optional ByVal bEdit As Boolean = False)

        If objTimeOffSetup.AccountId = Nothing Then
            objTimeOffSetup.TimeOffSetupId = Nothing
            objTimeOffSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objTimeOffSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimeOffSetup.CreatedById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)
            objTimeOffSetup.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            objTimeOffSetup.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objTimeOffSetup.ModifyById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)

        End If

        ' Assigned after the test above so the test still sees the loaded value.
        objTimeOffSetup.AccountId = System.Guid.Parse(Session("ses_objEmployee").AccountId.ToString)

        objTimeOffSetup.ShowProjectForTimeOff = chkShowProjectForTimeOff.Checked
        ' Reads the selected time-off type through DropDownValue, so the list must be bound first.
        objTimeOffSetup.ShowTimeOffTypeId = DropDownValue(ddShowTimeOffType)

    End Sub

    ''' <summary>
    ''' Only TSException is caught here; other exceptions reach the caller.
    ''' </summary>
    Private Sub SaveValuesTimeOffSetup()

        Try
            objTimeOffSetups.Save(objTimeOffSetup, False, True)
        Catch ex As TSException
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads, copies, saves, then shows LabTimeOffSetup and marks the time-off section active.
    ''' </summary>
    Private Sub ButTimeOffSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButTimeOffSetup.Click

        Try
            objTimeOffSetup = objTimeOffSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        GetValuseTimeOffSetup(True)
        SaveValuesTimeOffSetup()

        LabTimeOffSetup.Visible = True

        strActiveOrganization = ""
        strActiveGeneralPreferences = ""
        strActiveInvoiceSetup = ""
        strActiveTaskSetup = ""
        strActiveProjectSetup = ""
        strActiveTimeOffSetup = "active"
        strActiveExpenseSetup = ""
        strActiveTimesheetSetup = ""
    End Sub


#End Region

#Region "Expense Setup"
    ''' <summary>
    ''' Loads the expense setup into objExpenseSetup and shows its two flags and the print footer
    ''' text.
    ''' </summary>
    Private Sub SetValueExpenseSetup()

        Try
            objExpenseSetup = objExpenseSetups.GetById(Session("ses_objEmployee").AccountId.ToString)
        Catch ex As Exception
            Session("ses_objException") = ex
            Response.Redirect("ErrorPage.aspx")
        End Try

        chkShowClientInExpenseSheet.Checked = objExpenseSetup.ShowClientInExpenseSheet
        chkShowTaskinExpenseSheet.Checked = objExpenseSetup.ShowTaskinExpenseSheet
        txtExpenseSheetPrintFooter.Text = objExpenseSetup.ExpenseSheetPrintFooter.ToString
    End Sub
    ''' <summary>
    ''' Copies the expense controls onto objExpenseSetup, choosing creation or modification stamps
    ''' from the loaded AccountId like the other sections.
    ''' </summary>
    Private Sub GetValuseExpenseSetup(Optional ByVal bEdit As Boolean = False)

        If objExpenseSetup.AccountId = Nothing Then
            objExpenseSetup.ExpenseSetupId = Nothing
            objExpenseSetup.StatusId = System.Guid.Parse("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objExpenseSetup.StatusChangeDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objExpenseSetup.CreatedById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)
            objExpenseSetup.CreationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
        Else
            objExpenseSetup.ModificationDate = TimeZoneInfo.ConvertTime(Now(), TimeZoneInfo.FindSystemTimeZoneById(Session("ses_objEmployee").Timezone.TimeZoneValue))
            objExpenseSetup.ModifyById = System.Guid.Parse(Session("ses_objEmployee").EmployeeId.ToString)

        End If

        ' Set only after the new-or-existing test so that test sees the value as loaded.
        objExpenseSetup.AccountId = System.Guid.Parse(Session("ses_objEmployee").AccountId.ToString)

        objExpenseSetup.ShowClientInExpenseSheet = chkShowClientInExpenseSheet.Checked
        objExpenseSetup.ShowTaskinExpenseSheet = chkShowTaskinExpenseSheet.Checked
        objExpenseSetup.ExpenseSheetPrintFooter = txtExpenseSheetPrintFooter.Text
    End Sub
#End Region

End Class
