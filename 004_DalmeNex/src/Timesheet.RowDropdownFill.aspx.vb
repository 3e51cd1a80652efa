' Fills one dropdown in a grid row of the timesheet page from a business-layer lookup chosen by a
' field key, binds it, and returns the selected value. The row's client and project dropdowns feed
' the project and task lookups, so the client should be filled before the project, and the project
' before the task. Every query uses the session employee's account, and most also use ViewState
' "TimesheetId", whose absence swaps an empty argument for a fixed identifier. After a project
' list is bound, the row's client dropdown is set to match the chosen project.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports TTS
Imports System.Web


Partial Public Class Timesheet
    Inherits System.Web.UI.Page

#Region "Methods"


    ''' <summary>
    ''' strDropDownName is a control ID inside row nRow of Grd. strSelectFieldName picks the lookup.
    ''' strSeclectedValue is the parent value (client for projects, project for tasks), where the
    ''' empty-GUID string means the parent is read from the row. strSelectFieldId is the value to
    ''' preselect.
    ''' </summary>
    Private Function FillDropdown(ByVal strDropDownName As String, ByVal strSelectFieldName As String, ByVal nRow As Integer, Optional ByVal strSeclectedValue As String = "", Optional ByVal strSelectFieldId As String = "") As String
        ' FindControl returns a plain Control that is converted implicitly; the ID must exist in
        ' that row, because a Nothing result fails at the first property set below.
        Dim dropdown As DropDownList = Grd.Rows(nRow).FindControl(strDropDownName)
        ' Starting empty means an unmatched key, or a task fill with no project chosen, binds an
        ' empty list.
        Dim collection As ArrayList = New ArrayList()

        Select Case strSelectFieldName
            Case "LabClientId"
                Dim objClient As New Clients

                ' The final argument is empty for an employee who holds the role checked by
                ' IsEmployeeHaveRole; otherwise it is that employee's own EmployeeId. The same
                ' pattern recurs in the project and task calls.
                collection = objClient.GetClients(True, "", 0, "", "", "", "", "", "", "", "", "", "", "", "", 0, "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString))


                dropdown.DataValueField = "ClientId"
                dropdown.DataTextField = "ClientName"
            Case "LabProjectId"
                Dim objProject As New Projects


                ' An empty-GUID parent means the caller supplied no client, so when clients are
                ' shown, the row's ddClient selection is used instead.
                If strSeclectedValue = Guid.Empty.ToString Then

                    ' The client filter is passed in the fifth argument only when the setup shows
                    ' clients; otherwise that argument stays empty.
                    If objTimesheetSetup.ShowClientinTimesheet = True Then
                        collection = objProject.GetProjects(True, "", 0, "", CType(Grd.Rows(nRow).FindControl("ddClient"), DropDownList).SelectedValue, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", ViewState("startday"))
                    Else
                        collection = objProject.GetProjects(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", ViewState("startday"))
                    End If

                Else
                    If objTimesheetSetup.ShowClientinTimesheet = True Then
                        collection = objProject.GetProjects(True, "", 0, "", strSeclectedValue, "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", ViewState("startday"))
                    Else
                        collection = objProject.GetProjects(True, "", 0, "", "", "", "", "", "", "", #1/1/1900#, #1/1/1900#, "", "", "", "", "", "", 0, False, 0, "", "", "ac0122d5-3eb2-4d37-adc4-ec6210805968", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", ViewState("startday"))
                    End If
                End If
                dropdown.DataValueField = "ProjectId"
                dropdown.DataTextField = "ProjectName"
            Case "LabTaskId"
                ' SelectedIndex -1 means the project dropdown has no items, so there is no project
                ' to list tasks for.
                If CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList).SelectedIndex <> -1 Then
                    Dim objTask As New Tasks

                    If strSeclectedValue = Guid.Empty.ToString Then
                        ' The TimesheetId argument is empty when a timesheet is loaded and a fixed
                        ' identifier when it is not; cost centers, working types and absence types
                        ' follow the same rule.
                        collection = objTask.GetTasks(True, "", 0, CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList).SelectedValue, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", ViewState("startday"))
                    Else
                        collection = objTask.GetTasks(True, "", 0, strSeclectedValue, "", "", "", "", "", "", 0, 0, #1/1/1900#, #1/1/1900#, "", "", False, False, False, False, False, 0, 0, 0, "", "", 0, "", 0, #1/1/1900#, #1/1/1900#, IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "", "", "", "", "", "", "", "", "", "", IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString), "", ViewState("startday"))
                    End If

                    dropdown.DataValueField = "TaskId"
                    dropdown.DataTextField = "TaskName"
                Else
                    ' The code after End Select rebinds this dropdown to the still-empty
                    ' collection, so the result is an empty list with no value or text fields set.
                    dropdown.DataSource = Nothing
                    dropdown.DataBind()
                End If

            Case "LabCostCenterId"
                Dim objBusiness As New CostCenters
                Dim costCenter As New TTS.CostCenter

                collection = objBusiness.GetCostCenters(True, "", 0, "", "", 0, IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")

                ' A "<None>" entry with the empty GUID as its value is inserted at index 0, which
                ' makes it the default selection; the check before preselecting skips that value.
                costCenter.Name = "<None>"
                costCenter.CostCenterId = New Guid(Guid.Empty.ToString)
                collection.Insert(0, costCenter)
                dropdown.DataValueField = "CostCenterId"
                dropdown.DataTextField = "Name"
            Case "LabWorkTypeId"
                Dim objWorkingTypes As New WorkingTypes
                Dim objWorkingType As New TTS.WorkingType

                collection = objWorkingTypes.GetWorkingTypes(True, "", 0, "", "", 0, IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
                ' The same "<None>" placeholder rule as cost centers applies here.
                objWorkingType.Name = "<None>"
                objWorkingType.WorkingTypeId = New Guid(Guid.Empty.ToString)
                collection.Insert(0, objWorkingType)
                dropdown.DataValueField = "WorkingTypeId"
                dropdown.DataTextField = "Name"
            Case "LabAbsenceTypeId"
                Dim objTimeOffType As New TimeOffTypes
                ' No placeholder is added here, so the first absence type becomes the default.
                collection = objTimeOffType.GetTimeOffTypes(True, "", "", 0, IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", Session("ses_objEmployee").AccountId.ToString, "", "")
                dropdown.DataValueField = "TimeOffTypeId"
                dropdown.DataTextField = "Name"

        End Select
        dropdown.DataSource = collection
        ' A preselect happens only when editing a loaded timesheet and the value is neither empty
        ' nor the empty GUID. For example, strSelectFieldId = "" with TimesheetId set leaves the
        ' default first item selected.
        If Me.ViewState("TimesheetId") IsNot Nothing AndAlso (strSelectFieldId.Length > 0 And strSelectFieldId <> Guid.Empty.ToString) Then
            Try
                ' Before DataBind the list has no items, so the value is held and checked when
                ' binding; a value missing from the list raises an exception in DataBind rather
                ' than here.
                dropdown.SelectedValue = strSelectFieldId
            Catch ex As Exception
                dropdown.SelectedIndex = -1
            End Try


        End If
        ' A failed bind clears the selection here, and an empty string is returned. A failed
        ' client lookup is dropped, and the project's selection is returned.
        Try
            dropdown.DataBind()
        Catch ex As Exception
            dropdown.SelectedIndex = -1
            Return String.Empty
        End Try
        Try
            ' Keeps the row's client consistent with the project picked, including a default first
            ' project that no one chose explicitly.
            If strSelectFieldName = "LabProjectId" Then
                Dim objProject As New TTS.Project
                Dim objProjects As New Projects

                ' After a non-empty bind, the first item is selected when nothing was preselected,
                ' so the client follows that first project.
                If dropdown.SelectedIndex <> -1 Then
                    objProject = objProjects.GetById(dropdown.SelectedValue)
                    CType(Grd.Rows(nRow).FindControl("ddClient"), DropDownList).SelectedValue = objProject.ClientId.ToString
                End If

            End If

        Catch ex As Exception

        End Try

        ' This returns the bound selection: the first item when nothing was preselected, the
        ' empty-GUID string for a "<None>" default, or an empty string for an empty list. A
        ' project value returned here can be passed as strSeclectedValue when filling the task
        ' dropdown.
        Return dropdown.SelectedValue

    End Function


#End Region

End Class
