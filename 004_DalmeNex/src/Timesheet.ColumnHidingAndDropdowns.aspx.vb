' Sets up the timesheet grid's per-row controls by hiding percentage boxes and dropdowns and
' filling the cascading dropdowns. The grid's last three rows are handled apart from the others.
' The Hide methods and the detail branch of FillGridDropdown cover only rows 0 to Count-4.
' FillDropdown's return value feeds the next dropdown in the client, project and task chain, and
' the objTimesheetSetup flags decide which optional columns show.
Imports TTS
Imports LumenWorks.Framework.IO.Csv
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb

Partial Public Class Timesheet
    Inherits System.Web.UI.Page

#Region "FORM EVENTS"




#End Region
#Region "USER DEFINED"


    Private Sub HideTaskPercentage()
        ' The upper bound Count-4 leaves out the last three rows, so with 10 rows only rows 0 to 6
        ' are processed.
        For i As Integer = 0 To Grd.Rows.Count - 4

            CType(Grd.Rows(i).FindControl("txtDay1Per"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay2Per"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay3Per"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay4Per"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay5Per"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay6Per"), TextBox).Visible = False
            CType(Grd.Rows(i).FindControl("txtDay7Per"), TextBox).Visible = False
            ' Boxes for days 8 to 14 are hidden only when the period type equals this fixed ID;
            ' for any other type, only the first seven day boxes are touched.
            If objWorkingDayType.TimesheetPeriodTypeId.ToString = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd" Then
                CType(Grd.Rows(i).FindControl("txtDay8Per"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay9Per"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay10Per"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay11Per"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay12Per"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay13Per"), TextBox).Visible = False
                CType(Grd.Rows(i).FindControl("txtDay14Per"), TextBox).Visible = False
            End If
        Next
    End Sub

    Private Sub HideClientName()
        ' This uses the same row range as HideTaskPercentage, and only each row's control is
        ' hidden, not the grid column.
        For i As Integer = 0 To Grd.Rows.Count - 4
            CType(Grd.Rows(i).FindControl("ddClient"), DropDownList).Visible = False

        Next
    End Sub
    Private Sub HideWorkTypeName()
        For i As Integer = 0 To Grd.Rows.Count - 4
            CType(Grd.Rows(i).FindControl("ddWorkType"), DropDownList).Visible = False

        Next
    End Sub
    Private Sub HideCostCenterName()
        For i As Integer = 0 To Grd.Rows.Count - 4
            CType(Grd.Rows(i).FindControl("ddCostCenter"), DropDownList).Visible = False

        Next
    End Sub
    Private Sub FillGridDropdown()
        Dim strval As String = ""
        ' The columns start hidden and are shown again inside the loop when the matching setup
        ' flag is on.
        Grd.Columns(0).Visible = False
        Grd.Columns(3).Visible = False
        Grd.Columns(4).Visible = False
        For i As Integer = 0 To Grd.Rows.Count - 1
            ' With 10 rows, rows 0 to 6 take this detail branch, rows 7 and 8 take the time-off
            ' branch, and row 9 is left untouched.
            If i < Grd.Rows.Count - 3 Then
                Dim objTimesheetDetail As New TTS.TimesheetDetail

                ' A non-empty TimesheetDetailId marks a saved line, whose stored values preselect
                ' each dropdown; a new line keeps an empty TTS.TimesheetDetail.
                If Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0 Then
                    objTimesheetDetail = objTimesheetDetails.GetById(Grd.DataKeys(i)("TimesheetDetailId").ToString)

                End If
                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    Grd.Columns(0).Visible = True
                End If
                strval = FillDropdown("ddClient", "LabClientId", i, "", IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ClientId.ToString, ""))
                ' A saved line filters projects by its stored client, while a new line uses the
                ' string returned by the client FillDropdown call; this call's return then filters
                ' tasks the same way.
                strval = FillDropdown("ddProject", "LabProjectId", i, IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ClientId.ToString, strval), IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ProjectId.ToString, ""))
                FillDropdown("ddTask", "LabTaskId", i, IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.ProjectId.ToString, strval), IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.TaskId.ToString, ""))
                If objTimesheetSetup.ShowCostCenterinTimeSheet = True Then
                    Grd.Columns(3).Visible = True
                    FillDropdown("ddCostCenter", "LabCostCenterId", i, "", IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.CostCenterId.ToString, ""))
                End If
                If objTimesheetSetup.ShowWorkTypeinTimeSheet = True Then
                    Grd.Columns(4).Visible = True
                    FillDropdown("ddWorkType", "LabWorkTypeId", i, "", IIf(Grd.DataKeys(i)("TimesheetDetailId").ToString.Length > 0, objTimesheetDetail.WorkTypeId.ToString, ""))
                End If
            ElseIf i = Grd.Rows.Count - 3 Or i = Grd.Rows.Count - 2 Then

                If objTimesheetSetup.ShowClientinTimesheet = True Then
                    Grd.Columns(0).Visible = True
                End If
                ' The two time-off rows get only a client list and an absence-type list, with
                ' nothing preselected.
                strval = FillDropdown("ddClient", "LabClientId", i, "", "")
                FillDropdown("ddTimeOff", "LabAbsenceTypeId", i, "", "")

            End If
        Next
    End Sub


#End Region

End Class
