Partial Public Class EmployeeTimeOffCarryFarwords
    Inherits BaseTable

    ''' <summary>
    ''' Gives the base a blank EmployeeTimeOffCarryFarword, whose GetTableName is read as
    ''' objBaseRecordObject when building queries.
    ''' </summary>
    Public Sub New()
        MyBase.New(New EmployeeTimeOffCarryFarword)
    End Sub

    ''' <summary>
    ''' Builds one SELECT from the optional filters: each argument left at its default ("",
    ''' #1/1/1900#, 0) adds nothing, and each other one adds a condition joined by " and ". For
    ''' example, gudEmployeeId "X" and intNewValue 5 give "... where
    ''' tblEmployeeTimeOffCarryFarword.EmployeeId = 'X' and tblEmployeeTimeOffCarryFarword.NewValue
    ''' = 5".
    ''' </summary>
    Public Function GetEmployeeTimeOffCarryFarwordDataTable(Optional ByVal gudEmployeeTimeOffCarryFarwordId As String = "", _
                    Optional ByVal gudEmployeeId As String = "", _
                    Optional ByVal dtCarryFarwordDate As Date = #1/1/1900#, _
                    Optional ByVal gudTimeOffTypeId As String = "", _
                    Optional ByVal intOldValue As Integer = 0, _
                    Optional ByVal intNewValue As Integer = 0, _
                    Optional ByVal strEmployee As String = "", _
                    Optional ByVal strTimeOffType As String = "", _
                             Optional ByVal strfield() As String = Nothing, _
                       Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim intCount As Integer = 0
        Dim strSQLStatement As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strSQLCriteria As String = ""
        ' Field names go in as given, comma-separated, with FROM added after the last one; an
        ' empty but non-Nothing array adds neither columns nor FROM.
        If strfield Is Nothing Then
            strSQLStatement = strSQLStatement & " * FROM " & objBaseRecordObject.GetTableName
        Else
            intCount = 0
            For Each strTempFieldName As String In strfield
                If intCount = strfield.Count - 1 Then
                    strSQLStatement = strSQLStatement & strTempFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQLStatement = strSQLStatement & strTempFieldName & ", "
                End If
                intCount = intCount + 1
            Next
        End If
        ' Join clauses are appended verbatim after FROM and before any where, each preceded by a
        ' space.
        If strJoin IsNot Nothing Then
            For Each strTemp As String In strJoin
                strSQLStatement = strSQLStatement & " " & strTemp
            Next
        End If

        ' Text keys are quoted, with single quotes doubled, so O'Neil becomes O''Neil.
        If gudEmployeeTimeOffCarryFarwordId.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffCarryFarwordId = '" & Replace(gudEmployeeTimeOffCarryFarwordId, "'", "''") & "'"
        End If


        If gudEmployeeId.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If

        ' Because 1/1/1900 means "no filter", that date itself cannot be searched for; other dates
        ' are formatted by Utilities.SqlDate.
        If dtCarryFarwordDate <> #1/1/1900# Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".CarryFarwordDate = '" & Utilities.SqlDate(dtCarryFarwordDate) & "'"
        End If

        If gudTimeOffTypeId.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".TimeOffTypeId = '" & Replace(gudTimeOffTypeId, "'", "''") & "'"
        End If


        ' Only positive values filter, so rows with OldValue 0 cannot be selected this way; the
        ' same holds for NewValue below.
        If intOldValue > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".OldValue = " & intOldValue & ""
        End If


        If intNewValue > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".NewValue = " & intNewValue & ""
        End If


        ' Substring match on first name, a space and last name from tblEmployee, so "ann" matches
        ' "Joanne Smith".
        If strEmployee.Length > 0 Then
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If

        If strTimeOffType.Length > 0 Then
            ' Substring match on the Name column of tblTimeOffType.
            strSQLCriteria = strSQLCriteria & IIf(strSQLCriteria = "", "", " and ") & " " & strTableName & ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" & Replace(strTimeOffType, "'", "''") & "%')"
        End If

        ' " where" is added only when at least one condition exists; every condition already
        ' starts with a space.
        strSQLStatement = strSQLStatement & IIf(strSQLCriteria = "", "", " where") & strSQLCriteria
        ' Returns only the first table of the resulting DataSet.
        GetEmployeeTimeOffCarryFarwordDataTable = GetDataSet(strSQLStatement).Tables(0)
    End Function

End Class
