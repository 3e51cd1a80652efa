' Creates one starting time-off balance for an employee for each detail line of the employee's
' time-off policy. Policy details are fetched by the employee's policy and account. Each detail
' becomes an EmployeeTimeOffStatus with earned and available hours both seeded from its initial
' hours and consumed at zero, and is saved in turn.
Imports TTSL.DataUtilities

Partial Public Class Accounts
    Inherits BaseTable
#Region "TimeOff"
    Public Sub SaveSetEmployeeTimeOffStatusRecords(ByVal ObjEmployee As Employee)
        Dim tmpTimeOffPolicyDetials As New ArrayList
        Dim tmpEmployeeTimeOffStatuss As New EmployeeTimeOffStatuss
        Dim objTimeOffPolicyDetials As TimeOffPolicyDetials = (New TimeOffPolicyDetials)
        Dim objEmployeeTimeOffStatus As EmployeeTimeOffStatus
        Dim tmpTimeOffPolicyDetial As TimeOffPolicyDetial
        ' Only the policy id and account id arguments come from the employee; an empty result
        ' saves nothing.
        tmpTimeOffPolicyDetials = objTimeOffPolicyDetials.GetTimeOffPolicyDetials(True, "", ObjEmployee.EmployeeTimeOffPolicyId.ToString, "", #1/1/1900#, 0, 0, "", "", 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", ObjEmployee.AccountId.ToString, "", "", "", "", "", "")
        For Each tmpTimeOffPolicyDetial In tmpTimeOffPolicyDetials
            objEmployeeTimeOffStatus = New EmployeeTimeOffStatus
            objEmployeeTimeOffStatus.AccountId = ObjEmployee.AccountId
            'Sets the available time to the initial time from the
            'time off policy detial record
            objEmployeeTimeOffStatus.Available = tmpTimeOffPolicyDetial.InitialSetToHours
            ' With Consumed at zero, Available equals Earned minus Consumed from the start; for
            ' example, 40 initial hours gives 40 earned, 0 consumed and 40 available.
            objEmployeeTimeOffStatus.Consumed = 0
            objEmployeeTimeOffStatus.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ' Local Now is converted into the account's time zone; FindSystemTimeZoneById throws
            ' if the stored zone id is not a known system zone.
            objEmployeeTimeOffStatus.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjEmployee.Account.TimeZone.TimeZoneValue))
            'sets the earned time to the initial time from the
            'time off policy detial record
            objEmployeeTimeOffStatus.Earned = tmpTimeOffPolicyDetial.InitialSetToHours
            objEmployeeTimeOffStatus.EmployeeId = ObjEmployee.EmployeeId
            ' Now is read again here, so this can differ slightly from CreationDate.
            objEmployeeTimeOffStatus.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjEmployee.Account.TimeZone.TimeZoneValue))
            objEmployeeTimeOffStatus.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            objEmployeeTimeOffStatus.TimeOffPolicyDetialId = tmpTimeOffPolicyDetial.TimeOffPolicyDetialId
            objEmployeeTimeOffStatus.TimeOffTypeId = tmpTimeOffPolicyDetial.TimeOffTypeId
            tmpEmployeeTimeOffStatuss.Save(objEmployeeTimeOffStatus)
        Next
    End Sub
#End Region
End Class
