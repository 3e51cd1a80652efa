' Fills one drop-down inside a row of the Grd grid with clients, projects, tasks, cost centers,
' work types or time-off types, and returns its selected value. Each list is fetched from its TTS
' collection class, filtered by the session employee's account and, depending on
' IsEmployeeHaveRole, by the employee's own id. Project and task lists also depend on a parent id,
' or on the row's ddClient or ddProject selection. A saved value is restored only when ViewState
' holds a TimesheetId. After a project is bound, the row's client drop-down is moved to that
' project's client.
Imports TTS
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization


Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Binds the drop-down named strDropDownName in grid row nRow for the list picked by
    ''' strSelectFieldName and returns its selected value. strSelectFieldId is the saved selection
    ''' to restore.
    ''' strParentId filters the list: the client id for projects, the project id for tasks.
    ''' </summary>
    Private Function FillDropdown(ByVal strDropDownName As String, ByVal strSelectFieldName As String, ByVal nRow As Integer, Optional ByVal strParentId As String = "", Optional ByVal strSelectFieldId As String = "") As String

        ' FindControl returns Nothing when the row has no control of that name, so every later use
        ' of drp would then throw.
        Dim drp As DropDownList = CType(Grd.Rows(nRow).FindControl(strDropDownName), DropDownList)

        ' Starts empty, so an unmatched strSelectFieldName, or a task row with no project
        ' selected, binds an empty list.
        Dim alData As New ArrayList

        Select Case strSelectFieldName
            Case "LabClientId"
                Dim client As New Clients
                ' The last argument is an empty string when IsEmployeeHaveRole is true for the two
                ' ids, and the employee's own id otherwise. The same switch is repeated in every
                ' project and task query below.
                alData = client.GetClients(, , , , , , , , , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , CStr(IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString)))
                drp.DataValueField = "ClientId"
                drp.DataTextField = "ClientName"

            Case "LabProjectId"
                Dim project As New Projects
                ' For the all-zero parent id, the client filter comes from the row's current
                ' ddClient selection when clients are shown. Otherwise no client argument is
                ' passed at all.
                If strParentId = "00000000-0000-0000-0000-000000000000" Then
                    If objTimesheetSetup.ShowClientinTimesheet = True Then
                        alData = project.GetProjects(, , , , CType(Grd.Rows(nRow).FindControl("ddClient"), DropDownList).SelectedValue, , , , , , , , , , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , , , , , , , , , , CStr(IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString)), , Me.ViewState("startday"))

                    Else
                        alData = project.GetProjects(, , , , , , , , , , , , , , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , , , , , , , , , , CStr(IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString)), , Me.ViewState("startday"))
                    End If
                Else
                    ' A real parent id filters by client only when ShowClientinTimesheet is on.
                    ' With it off, the query is the same as in the other off branch.
                    If objTimesheetSetup.ShowClientinTimesheet = True Then
                        alData = project.GetProjects(, , , , strParentId, , , , , , , , , , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , , , , , , , , , , CStr(IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString)), , Me.ViewState("startday"))
                    Else
                        alData = project.GetProjects(, , , , , , , , , , , , , , , , , , , , , , , , , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , , , , , , , , , , CStr(IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString)), , Me.ViewState("startday"))
                    End If
                End If
                drp.DataValueField = "ProjectId"
                drp.DataTextField = "ProjectName"

            Case "LabTaskId"
                ' Tasks are only fetched once ddProject has a selection. Otherwise the list is
                ' bound empty here and bound empty again below.
                If CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList).SelectedIndex <> -1 Then
                    Dim task As New Tasks
                    If strParentId = "00000000-0000-0000-0000-000000000000" Then
                        ' The fixed id string is passed only while ViewState has no TimesheetId.
                        ' The cost center, work type and time-off queries use the same switch.
                        alData = task.GetTasks(, , , CType(Grd.Rows(nRow).FindControl("ddProject"), DropDownList).SelectedValue, , , , , , , , , , , , , , , , , , , , , , , , , , , , IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , , , , , , CStr(IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString)), , Me.ViewState("startday"))
                    Else
                        alData = task.GetTasks(, , , strParentId, , , , , , , , , , , , , , , , , , , , , , , , , , , , IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), , , , , , Session("ses_objEmployee").AccountId.ToString, , , , , , , , , , , , CStr(IIf(Session("ses_objEmployee").IsEmployeeHaveRole("40660cae-ea8f-420c-966f-eb0d1eb4a023", "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"), "", Session("ses_objEmployee").EmployeeId.ToString)), , Me.ViewState("startday"))
                    End If
                    drp.DataValueField = "TaskId"
                    drp.DataTextField = "TaskName"
                Else
                    drp.DataSource = Nothing
                    drp.DataBind()
                End If


            Case "LabCostCenterId"
                Dim costcenter As New CostCenters
                Dim cc As New TTS.CostCenter
                alData = costcenter.GetCostCenters(, , , , , , IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), , , , , , Session("ses_objEmployee").AccountId.ToString, , )
                cc.Name = "<None>"
                cc.CostCenterId = New Guid("00000000-0000-0000-0000-000000000000")
                ' The "<None>" entry sits first, so an unselected DropDownList shows it and
                ' returns its value. For example, opening a new timesheet returns
                ' "00000000-0000-0000-0000-000000000000" here.
                alData.Insert(0, cc)
                drp.DataValueField = "CostCenterId"
                drp.DataTextField = "Name"

            Case "LabWorkTypeId"
                Dim objWorkingTypes As New WorkingTypes
                Dim wt As New TTS.WorkingType
                alData = objWorkingTypes.GetWorkingTypes(, , , , , , IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), , , , , , Session("ses_objEmployee").AccountId.ToString, , )
                wt.Name = "<None>"
                wt.WorkingTypeId = New Guid("00000000-0000-0000-0000-000000000000")
                ' This gives work types the same leading "<None>" entry as cost centers.
                alData.Insert(0, wt)
                drp.DataValueField = "WorkingTypeId"
                drp.DataTextField = "Name"

            Case "LabAbsenceTypeId"
                Dim absencetype As New TimeOffTypes
                alData = absencetype.GetTimeOffTypes(, , , , IIf(Me.ViewState("TimesheetId") Is Nothing, "ac0122d5-3eb2-4d37-adc4-ec6210805968", ""), , , , , , Session("ses_objEmployee").AccountId.ToString, , )
                drp.DataValueField = "TimeOffTypeId"
                drp.DataTextField = "Name"

        End Select


        drp.DataSource = alData
        ' The saved value is restored only for an existing timesheet, and only when the id is
        ' non-empty and not all-zero. If assigning it throws, the list is left with no explicit
        ' selection.
        If Me.ViewState("TimesheetId") IsNot Nothing AndAlso (strSelectFieldId.Length > 0 And strSelectFieldId <> "00000000-0000-0000-0000-000000000000") Then
            Try
                drp.SelectedValue = strSelectFieldId
            Catch ex As Exception
                drp.SelectedIndex = -1
            End Try
        End If
        ' The exception from DataBind or from the project lookup is swallowed. The method still
        ' returns whatever drp has selected at that point.
        Try
            drp.DataBind()

            If strSelectFieldName = "LabProjectId" Then
                Dim pro As New TTS.Project
                Dim ps As New Projects
                ' When a project is selected, its ClientId is looked up and the row's ddClient is
                ' set to it. This keeps the client column consistent with the project.
                If drp.SelectedIndex <> -1 Then
                    pro = ps.GetById(drp.SelectedValue)
                    CType(Grd.Rows(nRow).FindControl("ddClient"), DropDownList).SelectedValue = pro.ClientId.ToString
                End If
            End If

        Catch ex As Exception


        End Try

        ' For a drop-down with items and no explicit selection, this is the first item's value;
        ' for an empty list it is an empty string. A caller can pass it as strParentId when
        ' filling the next list.
        Return drp.SelectedValue

    End Function


End Class
