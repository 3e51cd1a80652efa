Partial Public Class EmployeeTimeOffCarryFarwords

    Public Function GetEmployeeTimeOffCarryFarwords(Optional ByVal gudEmployeeTimeOffCarryFarwordId As String = "", _
                    Optional ByVal gudEmployeeId As String = "", _
                    Optional ByVal dtCarryFarwordDate As Date = #1/1/1900#, _
                    Optional ByVal gudTimeOffTypeId As String = "", _
                    Optional ByVal intOldValue As Integer = 0, _
                    Optional ByVal intNewValue As Integer = 0, _
                    Optional ByVal strEmployee As String = "", _
                    Optional ByVal strTimeOffType As String = "") As ArrayList
        Dim strSQLStatement As String
        Dim strSQLCriteria As String

        strSQLStatement = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        strSQLCriteria = ""
        If gudEmployeeTimeOffCarryFarwordId.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffCarryFarwordId = '" & Replace(gudEmployeeTimeOffCarryFarwordId, "'", "''") & "'"
        End If


        If gudEmployeeId.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If

        If dtCarryFarwordDate <> #1/1/1900# Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".CarryFarwordDate = '" & Utilities.SqlDate(dtCarryFarwordDate) & "'"
        End If

        If gudTimeOffTypeId.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".TimeOffTypeId = '" & Replace(gudTimeOffTypeId, "'", "''") & "'"
        End If


        If intOldValue > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".OldValue = " & intOldValue & ""
        End If


        If intNewValue > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".NewValue = " & intNewValue & ""
        End If


        If strEmployee.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If

        If strTimeOffType.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" & Replace(strTimeOffType, "'", "''") & "%')"
        End If

        strSQLStatement = strSQLStatement & IIf(strSQLCriteria = "", "", " where") & strSQLCriteria
        GetEmployeeTimeOffCarryFarwords = Search(strSQLStatement)
    End Function

    Public Function DeleteEmployeeTimeOffCarryFarword(ByVal intEmployeeTimeOffCarryFarwordId As String) As Boolean
        Dim strSQLStatement As String
        'Building the SQL statement
        strSQLStatement = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(intEmployeeTimeOffCarryFarwordId, "'", "''") & "'"

        DeleteEmployeeTimeOffCarryFarword = ExecuteSQL(strSQLStatement)
    End Function
End Class
