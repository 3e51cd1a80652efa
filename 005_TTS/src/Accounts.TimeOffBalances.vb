Imports TTSL.DataUtilities

Partial Public Class Accounts
    Inherits BaseTable
#Region "TimeOff"
    ''' <summary>
    ''' Saves one balance record per detail row of the employee's time-off policy; a policy with no
    ''' rows saves nothing.
    ''' </summary>
    Public Sub SaveSetEmployeeTimeOffStatusRecords(ByVal ObjEmployee As Employee)
        Dim tmpTimeOffPolicyDetials As New ArrayList
        Dim tmpEmployeeTimeOffStatuss As New EmployeeTimeOffStatuss
        Dim tmpTOffPolicyDetial As TimeOffPolicyDetials = (New TimeOffPolicyDetials)
        Dim tmpTOffPolDetialRecord As EmployeeTimeOffStatus
        Dim tmpTimeOffPolicyDetial As TimeOffPolicyDetial
        ' Only the policy id and account id come from the employee; the other arguments are fixed
        ' values.
        tmpTimeOffPolicyDetials = tmpTOffPolicyDetial.GetTimeOffPolicyDetials(True, "", ObjEmployee.EmployeeTimeOffPolicyId.ToString, "", #1/1/1900#, 0, 0, "", "", 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", ObjEmployee.AccountId.ToString, "", "", "", "", "", "")
        For Each tmpTimeOffPolicyDetial In tmpTimeOffPolicyDetials
            tmpTOffPolDetialRecord = New EmployeeTimeOffStatus
            tmpTOffPolDetialRecord.AccountId = ObjEmployee.AccountId
            'Sets the available time to the initial time from the
            'time off policy detial record
            tmpTOffPolDetialRecord.Available = tmpTimeOffPolicyDetial.InitialSetToHours
            tmpTOffPolDetialRecord.Consumed = 0
            tmpTOffPolDetialRecord.CreatedById = New Guid("00000000-0000-0000-0000-000000000000")
            ' FindSystemTimeZoneById throws if the account's zone id is unknown. Now is read again
            ' for the status date, so the two stamps can differ slightly.
            tmpTOffPolDetialRecord.CreationDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjEmployee.Account.TimeZone.TimeZoneValue))
            'sets the earned time to the initial time from the
            'time off policy detial record
            tmpTOffPolDetialRecord.Earned = tmpTimeOffPolicyDetial.InitialSetToHours
            tmpTOffPolDetialRecord.EmployeeId = ObjEmployee.EmployeeId
            tmpTOffPolDetialRecord.StatusChangeDate = TimeZoneInfo.ConvertTime(Now, TimeZoneInfo.FindSystemTimeZoneById(ObjEmployee.Account.TimeZone.TimeZoneValue))
            tmpTOffPolDetialRecord.StatusId = New Guid("ac0122d5-3eb2-4d37-adc4-ec6210805968")
            tmpTOffPolDetialRecord.TimeOffPolicyDetialId = tmpTimeOffPolicyDetial.TimeOffPolicyDetialId
            tmpTOffPolDetialRecord.TimeOffTypeId = tmpTimeOffPolicyDetial.TimeOffTypeId
            tmpEmployeeTimeOffStatuss.Save(tmpTOffPolDetialRecord)
        Next
    End Sub
#End Region
End Class
