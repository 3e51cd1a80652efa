Imports System.Data
Imports System.Data.SqlClient
Imports TTSL
Public Class WorkingDayTypes
	Inherits BaseTable

	Public Sub New()
		MyBase.New(New WorkingDayType())
	End Sub

	Public Function GetWorkingDayTypeDataTable(Optional bWithOutDelete As Boolean = True, Optional ByVal gudWorkingDayTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal intHoursPerDay As Integer = Nothing, Optional ByVal intMinimumHoursPerDay As Integer = Nothing, Optional ByVal intMaximumHoursPerDay As Integer = Nothing, Optional ByVal intMinimumHoursPerPeriod As Integer = Nothing, Optional ByVal intMaximumHoursPerPeriod As Integer = Nothing, Optional ByVal intMinimumPercentagePerDay As Integer = Nothing, Optional ByVal intMaximumPercentagePerDay As Integer = Nothing, Optional ByVal intMinimumPercentagePerPeriod As Integer = Nothing, Optional ByVal intMaximumPercentagePerPeriod As Integer = Nothing, Optional ByVal intTimesheetOverdue As Integer = Nothing, Optional ByVal intLockPreviousTimesheetPeriods As Integer = Nothing, Optional ByVal intLockNextTimesheetPeriods As Integer = Nothing, Optional ByVal intLockAllPeriodExceptPrevious As Integer = Nothing, Optional ByVal intLockAllPeriodExceptNext As Integer = Nothing, Optional ByVal intLockPreviousNextTimesheetsOn As Integer = Nothing, Optional ByVal gudTimesheetPeriodTypeId As String = "", Optional ByVal gudWeekStartDayId As String = "", Optional ByVal bLockAllPreviousTimesheets As Boolean = Nothing, Optional ByVal bLockAllNextTimesheets As Boolean = Nothing, Optional ByVal bEnableBalanceValidationForTimeOff As Boolean = Nothing, Optional ByVal bWorkingDayMonday As Boolean = Nothing, Optional ByVal bWorkingDayTuesday As Boolean = Nothing, Optional ByVal bWorkingDayWednesday As Boolean = Nothing, Optional ByVal bWorkingDayThursday As Boolean = Nothing, Optional ByVal bWorkingDayFriday As Boolean = Nothing, Optional ByVal bWorkingDaySaturday As Boolean = Nothing, Optional ByVal bWorkingDaySunday As Boolean = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheetPeriodType As String = "", Optional ByVal strWeekStartDay As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
		Dim dt As DataTable
		Dim strSQL As String
		Dim strWhere As String
		Dim strTableName As String
		strSQL = " SELECT "
		strTableName = objBaseRecordObject.GetTableName()
		strWhere = ""

           If strfield Is Nothing Then
               strSQL += " * FROM " + Me.objBaseRecordObject.GetTableName()
           Else
               Dim intColumn As Integer = 0
               For Each sColumn In strfield
                   If intColumn = (strfield.Count) - 1 Then
                       strSQL += sColumn + " FROM " + Me.objBaseRecordObject.GetTableName()
                   Else
                       strSQL += sColumn + ", "
                   End If
                   intColumn = intColumn + 1
               Next
           End If


           If Not strJoin Is Nothing Then
               For Each sJoinTable In strJoin
                   strSQL += " " + sJoinTable
               Next
           End If

           If gudWorkingDayTypeId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayTypeId = '" + gudWorkingDayTypeId.Replace("'", "''") + "'"
		End If
		If strName.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + strName.Replace("'", "''") + "%'"
		End If
		If intHoursPerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".HoursPerDay = " & intHoursPerDay & ""
		End If
		If intMinimumHoursPerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumHoursPerDay = " & intMinimumHoursPerDay & ""
		End If
		If intMaximumHoursPerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumHoursPerDay = " & intMaximumHoursPerDay & ""
		End If
		If intMinimumHoursPerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumHoursPerPeriod = " & intMinimumHoursPerPeriod & ""
		End If
		If intMaximumHoursPerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumHoursPerPeriod = " & intMaximumHoursPerPeriod & ""
		End If
		If intMinimumPercentagePerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumPercentagePerDay = " & intMinimumPercentagePerDay & ""
		End If
		If intMaximumPercentagePerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumPercentagePerDay = " & intMaximumPercentagePerDay & ""
		End If
		If intMinimumPercentagePerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumPercentagePerPeriod = " & intMinimumPercentagePerPeriod & ""
		End If
		If intMaximumPercentagePerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumPercentagePerPeriod = " & intMaximumPercentagePerPeriod & ""
		End If
		If intTimesheetOverdue > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimesheetOverdue = " & intTimesheetOverdue & ""
		End If
		If intLockPreviousTimesheetPeriods > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockPreviousTimesheetPeriods = " & intLockPreviousTimesheetPeriods & ""
		End If
		If intLockNextTimesheetPeriods > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockNextTimesheetPeriods = " & intLockNextTimesheetPeriods & ""
		End If
		If intLockAllPeriodExceptPrevious > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllPeriodExceptPrevious = " & intLockAllPeriodExceptPrevious & ""
		End If
		If intLockAllPeriodExceptNext > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllPeriodExceptNext = " & intLockAllPeriodExceptNext & ""
		End If
		If intLockPreviousNextTimesheetsOn > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockPreviousNextTimesheetsOn = " & intLockPreviousNextTimesheetsOn & ""
		End If
		If gudTimesheetPeriodTypeId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimesheetPeriodTypeId = '" + gudTimesheetPeriodTypeId.Replace("'", "''") + "'"
		End If
		If gudWeekStartDayId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WeekStartDayId = '" + gudWeekStartDayId.Replace("'", "''") + "'"
		End If
		If bLockAllPreviousTimesheets = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllPreviousTimesheets = " & If(bLockAllPreviousTimesheets, "1", "0") & ""
		End If
		If bLockAllNextTimesheets = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllNextTimesheets = " & If(bLockAllNextTimesheets, "1", "0") & ""
		End If
		If bEnableBalanceValidationForTimeOff = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".EnableBalanceValidationForTimeOff = " & If(bEnableBalanceValidationForTimeOff, "1", "0") & ""
		End If
		If bWorkingDayMonday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayMonday = " & If(bWorkingDayMonday, "1", "0") & ""
		End If
		If bWorkingDayTuesday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayTuesday = " & If(bWorkingDayTuesday, "1", "0") & ""
		End If
		If bWorkingDayWednesday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayWednesday = " & If(bWorkingDayWednesday, "1", "0") & ""
		End If
		If bWorkingDayThursday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayThursday = " & If(bWorkingDayThursday, "1", "0") & ""
		End If
		If bWorkingDayFriday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayFriday = " & If(bWorkingDayFriday, "1", "0") & ""
		End If
		If bWorkingDaySaturday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDaySaturday = " & If(bWorkingDaySaturday, "1", "0") & ""
		End If
		If bWorkingDaySunday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDaySunday = " & If(bWorkingDaySunday, "1", "0") & ""
		End If
		If gudStatusId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
		End If
		If dtStatusChangeDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
		End If
		If dtCreationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
		End If
		If gudCreatedById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
		End If
		If dtModificationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
		End If
		If gudModifyById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
		End If

		If gudAccountId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
		End If

		If strTimesheetPeriodType.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimesheetPeriodTypeId in (Select TimesheetPeriodTypeId from tblTimesheetPeriodType where Name like '%" + strTimesheetPeriodType.Replace("'", "''") + "%')"
		End If

		If strWeekStartDay.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WeekStartDayId in (Select WeekStartDayId from tblWeekStartDay where Name like '%" + strWeekStartDay.Replace("'", "''") + "%')"
		End If

		If strStatus.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
		End If


		If strAccount.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
		End If

		If bWithOutDelete = True Then
			strWhere += IIf(strWhere = "", "", " and ")
			strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If

		strSQL += IIf(strWhere = "", "", " where") + strWhere + " ORDER BY " + strTableName + ".CreationDate" + "  DESC"
		dt = GetDataSet(strSQL).Tables(0)

		Return dt
	End Function

	Public Function GetWorkingDayTypes(Optional bWithOutDelete As Boolean = True, Optional ByVal gudWorkingDayTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal intHoursPerDay As Integer = Nothing, Optional ByVal intMinimumHoursPerDay As Integer = Nothing, Optional ByVal intMaximumHoursPerDay As Integer = Nothing, Optional ByVal intMinimumHoursPerPeriod As Integer = Nothing, Optional ByVal intMaximumHoursPerPeriod As Integer = Nothing, Optional ByVal intMinimumPercentagePerDay As Integer = Nothing, Optional ByVal intMaximumPercentagePerDay As Integer = Nothing, Optional ByVal intMinimumPercentagePerPeriod As Integer = Nothing, Optional ByVal intMaximumPercentagePerPeriod As Integer = Nothing, Optional ByVal intTimesheetOverdue As Integer = Nothing, Optional ByVal intLockPreviousTimesheetPeriods As Integer = Nothing, Optional ByVal intLockNextTimesheetPeriods As Integer = Nothing, Optional ByVal intLockAllPeriodExceptPrevious As Integer = Nothing, Optional ByVal intLockAllPeriodExceptNext As Integer = Nothing, Optional ByVal intLockPreviousNextTimesheetsOn As Integer = Nothing, Optional ByVal gudTimesheetPeriodTypeId As String = "", Optional ByVal gudWeekStartDayId As String = "", Optional ByVal bLockAllPreviousTimesheets As Boolean = Nothing, Optional ByVal bLockAllNextTimesheets As Boolean = Nothing, Optional ByVal bEnableBalanceValidationForTimeOff As Boolean = Nothing, Optional ByVal bWorkingDayMonday As Boolean = Nothing, Optional ByVal bWorkingDayTuesday As Boolean = Nothing, Optional ByVal bWorkingDayWednesday As Boolean = Nothing, Optional ByVal bWorkingDayThursday As Boolean = Nothing, Optional ByVal bWorkingDayFriday As Boolean = Nothing, Optional ByVal bWorkingDaySaturday As Boolean = Nothing, Optional ByVal bWorkingDaySunday As Boolean = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strTimesheetPeriodType As String = "", Optional ByVal strWeekStartDay As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
		Dim strSQL As String
		Dim strWhere As String
		Dim strTableName As String
		strSQL = " SELECT * FROM " + Me.objBaseRecordObject.GetTableName()
		strTableName = objBaseRecordObject.GetTableName()
		strWhere = ""

		If gudWorkingDayTypeId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayTypeId = '" + gudWorkingDayTypeId.Replace("'", "''") + "'"
		End If
		If strName.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + strName.Replace("'", "''") + "%'"
		End If
		If intHoursPerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".HoursPerDay = " & intHoursPerDay & ""
		End If
		If intMinimumHoursPerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumHoursPerDay = " & intMinimumHoursPerDay & ""
		End If
		If intMaximumHoursPerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumHoursPerDay = " & intMaximumHoursPerDay & ""
		End If
		If intMinimumHoursPerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumHoursPerPeriod = " & intMinimumHoursPerPeriod & ""
		End If
		If intMaximumHoursPerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumHoursPerPeriod = " & intMaximumHoursPerPeriod & ""
		End If
		If intMinimumPercentagePerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumPercentagePerDay = " & intMinimumPercentagePerDay & ""
		End If
		If intMaximumPercentagePerDay > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumPercentagePerDay = " & intMaximumPercentagePerDay & ""
		End If
		If intMinimumPercentagePerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MinimumPercentagePerPeriod = " & intMinimumPercentagePerPeriod & ""
		End If
		If intMaximumPercentagePerPeriod > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".MaximumPercentagePerPeriod = " & intMaximumPercentagePerPeriod & ""
		End If
		If intTimesheetOverdue > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimesheetOverdue = " & intTimesheetOverdue & ""
		End If
		If intLockPreviousTimesheetPeriods > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockPreviousTimesheetPeriods = " & intLockPreviousTimesheetPeriods & ""
		End If
		If intLockNextTimesheetPeriods > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockNextTimesheetPeriods = " & intLockNextTimesheetPeriods & ""
		End If
		If intLockAllPeriodExceptPrevious > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllPeriodExceptPrevious = " & intLockAllPeriodExceptPrevious & ""
		End If
		If intLockAllPeriodExceptNext > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllPeriodExceptNext = " & intLockAllPeriodExceptNext & ""
		End If
		If intLockPreviousNextTimesheetsOn > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockPreviousNextTimesheetsOn = " & intLockPreviousNextTimesheetsOn & ""
		End If
		If gudTimesheetPeriodTypeId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimesheetPeriodTypeId = '" + gudTimesheetPeriodTypeId.Replace("'", "''") + "'"
		End If
		If gudWeekStartDayId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WeekStartDayId = '" + gudWeekStartDayId.Replace("'", "''") + "'"
		End If
		If bLockAllPreviousTimesheets = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllPreviousTimesheets = " & If(bLockAllPreviousTimesheets, "1", "0") & ""
		End If
		If bLockAllNextTimesheets = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".LockAllNextTimesheets = " & If(bLockAllNextTimesheets, "1", "0") & ""
		End If
		If bEnableBalanceValidationForTimeOff = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".EnableBalanceValidationForTimeOff = " & If(bEnableBalanceValidationForTimeOff, "1", "0") & ""
		End If
		If bWorkingDayMonday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayMonday = " & If(bWorkingDayMonday, "1", "0") & ""
		End If
		If bWorkingDayTuesday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayTuesday = " & If(bWorkingDayTuesday, "1", "0") & ""
		End If
		If bWorkingDayWednesday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayWednesday = " & If(bWorkingDayWednesday, "1", "0") & ""
		End If
		If bWorkingDayThursday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayThursday = " & If(bWorkingDayThursday, "1", "0") & ""
		End If
		If bWorkingDayFriday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDayFriday = " & If(bWorkingDayFriday, "1", "0") & ""
		End If
		If bWorkingDaySaturday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDaySaturday = " & If(bWorkingDaySaturday, "1", "0") & ""
		End If
		If bWorkingDaySunday = True Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WorkingDaySunday = " & If(bWorkingDaySunday, "1", "0") & ""
		End If
		If gudStatusId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
		End If
		If dtStatusChangeDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
		End If
		If dtCreationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
		End If
		If gudCreatedById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
		End If
		If dtModificationDate <> #1/1/1900# Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
		End If
		If gudModifyById.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
		End If

		If gudAccountId.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
		End If

		If strTimesheetPeriodType.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".TimesheetPeriodTypeId in (Select TimesheetPeriodTypeId from tblTimesheetPeriodType where Name like '%" + strTimesheetPeriodType.Replace("'", "''") + "%')"
		End If

		If strWeekStartDay.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".WeekStartDayId in (Select WeekStartDayId from tblWeekStartDay where Name like '%" + strWeekStartDay.Replace("'", "''") + "%')"
		End If

		If strStatus.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
		End If


		If strAccount.Length > 0 Then
			strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
		End If

		If bWithOutDelete = True Then
			strWhere += IIf(strWhere = "", "", " and ")
			strWhere += " " + strTableName + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
		End If

		strSQL += IIf(strWhere = "", "", " where") + strWhere + " ORDER BY " + strTableName + ".CreationDate" + "  DESC"
		Return Search(strSQL)
	End Function

End Class
