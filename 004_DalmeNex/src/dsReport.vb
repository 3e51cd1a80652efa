' The DataSet the report pages fill through Report.GetData and hand to the report viewer under the
' name "dsReport". It holds one table for each report; the columns are those of the report's query.
Public Class dsReport
    Inherits DataSet

    Public Sub New()
        MyBase.New("dsReport")
        For Each strTable As String In New String() {"tblAbsenceSummaryReport", "tblAllClientsReport", "tblAllDepartmentsReport", "tblAllEmployeesReport", "tblAllExternalUsersReport", "tblAllLocationsReport", "tblAllProjectsofOrganization", "tblAttendanceDetailReport", "tblEmployeeAbsenceDetailReport", "tblEmployeeAttendanceSummaryReport", "tblEmployeeTimeOffAuditReport", "tblExpenseSheetAuditTrailReport", "tblTimesheetAuditTrailReport"}
            Me.Tables.Add(strTable)
        Next
    End Sub
End Class
