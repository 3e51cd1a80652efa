' Holds the state of a daily timesheet page: instances of timesheet, timesheet detail, setup,
' working-day-type and employee attendance objects, plus SQL column and join fragments for reading
' timesheet detail and attendance rows with their status and absence type names. The column lists
' name tables such as tblStatus and tblAbsenceType, so each must be paired with the join list that
' brings those tables in.
Imports System.Data
Imports TTS

Partial Public Class TimesheetDaily
    Inherits System.Web.UI.Page

    Dim GeneralPreferences As New GeneralPreferences
    Dim GeneralPreferencess As New GeneralPreferencess
    Dim objTimesheet As New TTS.Timesheet
    Dim objTimesheets As New Timesheets
    Dim objTimesheetDetail As New TTS.TimesheetDetail
    Dim objTimesheetDetails As New TimesheetDetails
    Dim objTimesheetSetup As New TimesheetSetup
    Dim objTimesheetSetups As New TimesheetSetups
    Dim objTimesheetDetailTimes As New TimesheetDetailTimes
    Dim objWorkingDayType As New WorkingDayType
    Dim strTimesheetId As String = ""

    Dim objTimesheetDetailApprovals As New TimesheetDetailApprovals
    Dim objEmployeeAttendance As New EmployeeAttendance
    Dim objEmployeeAttendances As New EmployeeAttendances

    Dim dtEmployeeAttendance As New DataTable
    Dim bSetStatusEnabeDisable As Boolean = True
    Dim dt As New DataTable
    ''' <summary>
    ''' Selects tblStatus.Name as StatusName, so any query using these columns also needs strJoin.
    ''' </summary>
    Dim strField() As String = {"tblTimesheetDetail.TimesheetDetailId", "tblTimesheetDetail.TimesheetId", "tblTimesheetDetail.ClientId", "tblTimesheetDetail.ProjectId", "tblTimesheetDetail.TaskId", "tblTimesheetDetail.CostCenterId",
                                            "tblTimesheetDetail.WorkTypeId", "tblTimesheetDetail.AbsenceTypeId", "tblStatus.Name as StatusName", "tblTimesheetDetail.StatusId"}
    Dim strJoin() As String = {" LEFT OUTER JOIN tblStatus on tblTimesheetDetail.StatusId = tblStatus.StatusId"}
    ''' <summary>
    ''' CONVERT style 22 gives "mm/dd/yy hh:mi:ss AM", so RIGHT(…, 11) keeps only the time, e.g.
    ''' "08/19/22 11:50:30 AM" becomes "11:50:30 AM". An AttendanceOut dated Jan 01, 1900 is
    ''' returned as an empty string.
    ''' </summary>
    Dim strFieldEmployeeAttendance() As String = {"tblEmployeeAttendance.EmployeeAttendanceId" _
                                      , "tblEmployeeAttendance.EmployeeId" _
                                      , "RIGHT(CONVERT(CHAR(20),tblEmployeeAttendance.AttendanceIn, 22), 11) as AttendanceIn" _
                                      , "case when LEFT(CONVERT(VARCHAR,tblEmployeeAttendance.AttendanceOut, 107), 12)= 'Jan 01, 1900' then '' else RIGHT(CONVERT(CHAR(20),tblEmployeeAttendance.AttendanceOut, 22), 11) end as AttendanceOut" _
                                      , "tblAbsenceType.Name as AbsenceTypeName" _
                                      , "tblStatus.Name as StatusName",
                                              "tblEmployeeAttendance.GeoLocation",
                                              "tblEmployeeAttendance.Longitude",
                                              "tblEmployeeAttendance.Latitude"}

    ''' <summary>
    ''' Uses the same time and name expressions but leaves out the id, employee and location
    ''' columns, and still needs strJoinEmployeeAttendance.
    ''' </summary>
    Dim strFieldWithoutIdEmployeeAttendance() As String = {"RIGHT(CONVERT(CHAR(20),tblEmployeeAttendance.AttendanceIn, 22), 11) as AttendanceIn" _
    , "case when LEFT(CONVERT(VARCHAR,tblEmployeeAttendance.AttendanceOut, 107), 12)= 'Jan 01, 1900' then '' else RIGHT(CONVERT(CHAR(20),tblEmployeeAttendance.AttendanceOut, 22), 11) end as AttendanceOut" _
    , "tblAbsenceType.Name as AbsenceTypeName" _
    , "tblStatus.Name as StatusName"}

    ''' <summary>
    ''' Outer joins keep attendance rows that have no absence type or status, giving NULL names for
    ''' them.
    ''' </summary>
    Dim strJoinEmployeeAttendance() As String = {
       " LEFT OUTER JOIN tblAbsenceType on tblEmployeeAttendance.AbsenceTypeId = tblAbsenceType.AbsenceTypeId" _
     , " LEFT OUTER JOIN tblStatus on tblEmployeeAttendance.StatusId = tblStatus.StatusId"
    }

    Dim strSource As String = ""
    Dim Days As Integer = 7

    ''' <summary>
    ''' The empty constructor leaves all setup to the field initialisers above, which run for each
    ''' new page instance.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
