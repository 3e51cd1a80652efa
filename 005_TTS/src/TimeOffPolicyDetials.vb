Imports System.Data.SqlClient
''' <summary>
''' Data-access class for time-off policy detail rows. Two search methods build the same WHERE
''' clause from optional filters. Save pushes changes in InitialSetToHours or MaximumAvailableHour
''' onto the time-off balances of the employees fetched for that policy, then writes the row through
''' the base class.
''' </summary>
Public Class TimeOffPolicyDetials
    Inherits BaseTable

    ''' <summary>
    ''' Hands a fresh TimeOffPolicyDetial to the BaseTable constructor. The queries below read their
    ''' table name through objBaseRecordObject.GetTableName(), and GetById, Save, Search and
    ''' GetDataSet come from the base class.
    ''' </summary>
    Public Sub New()
        MyBase.New(New TimeOffPolicyDetial)
    End Sub

#Region "Search"

    ''' <summary>
    ''' Builds a SELECT over the detail table and returns the first table of the result. Each filter
    ''' applies only when it differs from its default: strings when non-empty, dates when not
    ''' #1/1/1900#, integers only when greater than 0, so a search for zero hours is not possible.
    ''' String filters are read with .Length, so callers must pass an empty string rather than
    ''' Nothing. All active conditions are joined with AND, and rows are sorted by CreationDate,
    ''' newest first.
    ''' </summary>
    Public Function GetTimeOffPolicyDetialDataTable(Optional ByVal bWithOutDelete As Boolean = True,
                                                    Optional ByVal gudTimeOffPolicyDetialId As String = "",
                                                    Optional ByVal gudTimeOffPolicyId As String = "",
                                                    Optional ByVal gudTimeOffTypeId As String = "",
                                                    Optional ByVal dtEffectiveDate As Date = #1/1/1900#,
                                                    Optional ByVal intInitialSetToHours As Integer = 0,
                                                    Optional ByVal intEarnHours As Integer = 0,
                                                    Optional ByVal gudEarnPeriodId As String = "",
                                                    Optional ByVal gudResetAtId As String = "",
                                                    Optional ByVal intResetHours As Integer = 0,
                                                    Optional ByVal intMaximumAvailableHour As Integer = 0,
                                                    Optional ByVal gudStatusId As String = "",
                                                    Optional ByVal dtStatusChangeDate As Date = #1/1/1900#,
                                                    Optional ByVal dtCreationDate As Date = #1/1/1900#,
                                                    Optional ByVal gudCreatedById As String = "",
                                                    Optional ByVal dtModificationDate As Date = #1/1/1900#,
                                                    Optional ByVal gudModifyById As String = "",
                                                    Optional ByVal gudAccountId As String = "",
                                                    Optional ByVal strTimeOffPolicy As String = "",
                                                    Optional ByVal strTimeOffType As String = "",
                                                    Optional ByVal strEarnPeriod As String = "",
                                                    Optional ByVal strResetAt As String = "",
                                                    Optional ByVal strStatus As String = "",
                                                    Optional ByVal strAccount As String = "",
                                                    Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable

        Dim dt As DataTable

        Dim strQuery As String = " SELECT "

        ' Every condition qualifies its column with this table name, so filters stay unambiguous
        ' when strJoin brings in other tables that have columns of the same name.
        Dim strTable As String = objBaseRecordObject.GetTableName()


        Dim strCondition As String = ""
        ' With no column list the query selects every column. Otherwise the strfield entries are
        ' joined with commas and FROM is written after the last one, so {"A","B"} gives " SELECT
        ' A, B FROM T". A non-null strfield needs at least one entry, because FROM is only
        ' appended inside the loop.
        If strfield Is Nothing Then
            strQuery = strQuery & " * FROM " & objBaseRecordObject.GetTableName()
        Else

            Dim index As Integer = 0
            For Each field As String In strfield
                ' index tracks the position so that the last field is followed by FROM instead of
                ' a trailing comma.
                If index = (strfield.Count() - 1) Then
                    strQuery = strQuery & field & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strQuery = strQuery & field & ", "
                End If
                index = index + 1
            Next

        End If


        ' Join clauses are inserted verbatim, each preceded by a space, after FROM and before
        ' WHERE, so each entry must be a complete join fragment including its ON part.
        If strJoin IsNot Nothing Then
            For Each join As String In strJoin

                strQuery = strQuery & " " & join
            Next
        End If

        ' Each ID filter doubles single quotes and wraps the value in quotes. The IIf prefix adds
        ' " and " only when an earlier condition exists, so the first condition gets no leading
        ' connector.
        If gudTimeOffPolicyDetialId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffPolicyDetialId = '" & gudTimeOffPolicyDetialId.Replace("'", "''") & "'"
        End If


        If Not gudTimeOffPolicyId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffPolicyId = '" & gudTimeOffPolicyId.Replace("'", "''") & "'"

        End If


        ' IDs are compared as quoted text, so the caller's string must match the stored value's
        ' text form for the row to be found.
        If Not gudTimeOffTypeId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffTypeId = '" & gudTimeOffTypeId.Replace("'", "''") & "'"

        End If


        ' Dates are matched for equality after formatting by Utilities.SqlDate. #1/1/1900# is the
        ' "not set" marker shared by all date parameters of this method.
        If Not dtEffectiveDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EffectiveDate = '" & Utilities.SqlDate(dtEffectiveDate) & "'"

        End If


        ' Numeric filters are written unquoted. Because of the > 0 test, 0 and negative values are
        ' treated as absent rather than searched for.
        If intInitialSetToHours > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".InitialSetToHours = " & intInitialSetToHours & ""

        End If


        If intEarnHours > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EarnHours = " & intEarnHours & ""

        End If


        If Not gudEarnPeriodId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EarnPeriodId = '" & gudEarnPeriodId.Replace("'", "''") & "'"

        End If


        If Not gudResetAtId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ResetAtId = '" & gudResetAtId.Replace("'", "''") & "'"

        End If


        If intResetHours > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ResetHours = " & intResetHours & ""

        End If


        If intMaximumAvailableHour > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".MaximumAvailableHour = " & intMaximumAvailableHour & ""

        End If


        If Not gudStatusId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"

        End If


        ' Same date rule as EffectiveDate: a StatusChangeDate of #1/1/1900# adds no condition.
        If Not dtStatusChangeDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"

        End If


        If Not dtCreationDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"

        End If


        If Not gudCreatedById.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"

        End If


        If Not dtModificationDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"

        End If


        If Not gudModifyById.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"

        End If


        If Not gudAccountId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"

        End If

        ' Name filters match through a subquery on the lookup table using LIKE '%text%', so "Sick"
        ' matches any policy whose Name contains it. If gudTimeOffPolicyId is also given, both
        ' conditions must hold.
        If (Not strTimeOffPolicy.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffPolicyId in (Select TimeOffPolicyId from tblTimeOffPolicy where Name like '%" & strTimeOffPolicy.Replace("'", "''") & "%')"
        End If

        If (Not strTimeOffType.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" & strTimeOffType.Replace("'", "''") & "%')"
        End If

        If (Not strEarnPeriod.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EarnPeriodId in (Select EarnPeriodId from tblEarnPeriod where Name like '%" & strEarnPeriod.Replace("'", "''") & "%')"
        End If

        If (Not strResetAt.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ResetAtId in (Select ResetAtId from tblResetAt where Name like '%" & strResetAt.Replace("'", "''") & "%')"
        End If

        If (Not strStatus.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If

        If (Not strAccount.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            ' Combined with gudAccountId, a row must satisfy both the exact id and the name match.
            strCondition = strCondition + " " + strTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If


        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this fixed
        ' GUID are excluded; pass False to include them. This condition is appended last, so it is
        ' ANDed with any gudStatusId or strStatus filter.
        If bWithOutDelete = True Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' With table name T, gudTimeOffPolicyId "abc" and all other defaults, this produces "
        ' SELECT * FROM T where  T.TimeOffPolicyId = 'abc' and  T.StatusId  <> (the fixed GUID)
        ' ORDER BY T.CreationDate  DESC". With bWithOutDelete False and no filters at all, no
        ' WHERE is written.
        strQuery = strQuery + IIf(strCondition = "", "", " where") + strCondition
        strQuery += " ORDER BY " & strTable & ".CreationDate  DESC"

        ' Only the first table of the returned DataSet is passed back to the caller.
        dt = GetDataSet(strQuery).Tables(0)

        Return dt

    End Function

    ''' <summary>
    ''' Takes the same filters, defaults and matching rules as GetTimeOffPolicyDetialDataTable. It
    ''' always selects every column with no joins, sorts by CreationDate ascending, and returns the
    ''' objects produced by the base-class Search instead of a DataTable. A filter change made in
    ''' one method has to be repeated in the other for the two to stay in step.
    ''' </summary>
    Public Function GetTimeOffPolicyDetials(Optional ByVal bWithOutDelete As Boolean = True,
                                            Optional ByVal gudTimeOffPolicyDetialId As String = "",
                                            Optional ByVal gudTimeOffPolicyId As String = "",
                                            Optional ByVal gudTimeOffTypeId As String = "",
                                            Optional ByVal dtEffectiveDate As Date = #1/1/1900#,
                                            Optional ByVal intInitialSetToHours As Integer = 0,
                                            Optional ByVal intEarnHours As Integer = 0,
                                            Optional ByVal gudEarnPeriodId As String = "",
                                            Optional ByVal gudResetAtId As String = "",
                                            Optional ByVal intResetHours As Integer = 0,
                                            Optional ByVal intMaximumAvailableHour As Integer = 0,
                                            Optional ByVal gudStatusId As String = "",
                                            Optional ByVal dtStatusChangeDate As Date = #1/1/1900#,
                                            Optional ByVal dtCreationDate As Date = #1/1/1900#,
                                            Optional ByVal gudCreatedById As String = "",
                                            Optional ByVal dtModificationDate As Date = #1/1/1900#,
                                            Optional ByVal gudModifyById As String = "",
                                            Optional ByVal gudAccountId As String = "",
                                            Optional ByVal strTimeOffPolicy As String = "",
                                            Optional ByVal strTimeOffType As String = "",
                                            Optional ByVal strEarnPeriod As String = "",
                                            Optional ByVal strResetAt As String = "",
                                            Optional ByVal strStatus As String = "",
                                            Optional ByVal strAccount As String = "") As ArrayList

        Dim strQuery As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()


        Dim strTable As String = objBaseRecordObject.GetTableName()


        ' The conditions below follow the same pattern as in the DataTable method: the
        ' quote-doubled ID, the #1/1/1900# date marker, the > 0 numbers and the LIKE subqueries.
        Dim strCondition As String = ""

        If gudTimeOffPolicyDetialId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffPolicyDetialId = '" & gudTimeOffPolicyDetialId.Replace("'", "''") & "'"
        End If


        If Not gudTimeOffPolicyId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffPolicyId = '" & gudTimeOffPolicyId.Replace("'", "''") & "'"

        End If


        If Not gudTimeOffTypeId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffTypeId = '" & gudTimeOffTypeId.Replace("'", "''") & "'"

        End If


        ' As above, #1/1/1900# leaves the effective date unfiltered.
        If Not dtEffectiveDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EffectiveDate = '" & Utilities.SqlDate(dtEffectiveDate) & "'"

        End If


        ' A value of 0 skips this filter, so rows with zero initial hours cannot be singled out
        ' here.
        If intInitialSetToHours > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".InitialSetToHours = " & intInitialSetToHours & ""

        End If


        If intEarnHours > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EarnHours = " & intEarnHours & ""

        End If


        If Not gudEarnPeriodId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EarnPeriodId = '" & gudEarnPeriodId.Replace("'", "''") & "'"

        End If


        If Not gudResetAtId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ResetAtId = '" & gudResetAtId.Replace("'", "''") & "'"

        End If


        If intResetHours > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ResetHours = " & intResetHours & ""

        End If


        If intMaximumAvailableHour > 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".MaximumAvailableHour = " & intMaximumAvailableHour & ""

        End If


        If Not gudStatusId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".StatusId = '" & gudStatusId.Replace("'", "''") & "'"

        End If


        If Not dtStatusChangeDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"

        End If


        If Not dtCreationDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"

        End If


        If Not gudCreatedById.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".CreatedById = '" & gudCreatedById.Replace("'", "''") & "'"

        End If


        If Not dtModificationDate = #1/1/1900# Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"

        End If


        If Not gudModifyById.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ModifyById = '" & gudModifyById.Replace("'", "''") & "'"

        End If


        If Not gudAccountId.Length = 0 Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".AccountId = '" & gudAccountId.Replace("'", "''") & "'"

        End If

        ' The LIKE subquery matches partial policy names, and its result is ANDed with any exact
        ' TimeOffPolicyId given above.
        If (Not strTimeOffPolicy.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffPolicyId in (Select TimeOffPolicyId from tblTimeOffPolicy where Name like '%" & strTimeOffPolicy.Replace("'", "''") & "%')"
        End If

        If (Not strTimeOffType.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" & strTimeOffType.Replace("'", "''") & "%')"
        End If

        If (Not strEarnPeriod.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".EarnPeriodId in (Select EarnPeriodId from tblEarnPeriod where Name like '%" & strEarnPeriod.Replace("'", "''") & "%')"
        End If

        If (Not strResetAt.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".ResetAtId in (Select ResetAtId from tblResetAt where Name like '%" & strResetAt.Replace("'", "''") & "%')"
        End If

        If (Not strStatus.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".StatusId in (Select StatusId from tblStatus where Name like '%" & strStatus.Replace("'", "''") & "%')"
        End If

        If (Not strAccount.Length = 0) Then

            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition + " " + strTable + ".AccountId in (Select AccountId from tblAccount where Name like '%" & strAccount.Replace("'", "''") & "%')"
        End If


        ' The fixed StatusId exclusion is appended last, exactly as in
        ' GetTimeOffPolicyDetialDataTable.
        If bWithOutDelete = True Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition = strCondition & " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strQuery = strQuery + IIf(strCondition = "", "", " where") + strCondition
        ' There is no DESC here, so the oldest rows come first, the reverse of
        ' GetTimeOffPolicyDetialDataTable.
        strQuery += " ORDER BY " & strTable & ".CreationDate "

        Return Search(strQuery)

    End Function
    ''' <summary>
    ''' When the record's id is not the all-zero GUID string, the stored version is read by id and
    ''' compared with the incoming one so employee balances can be adjusted. Then the base Save
    ''' writes the record and its result is returned. GetById must run before MyBase.Save; otherwise
    ''' it would read the already-updated row and every difference would be zero.
    ''' </summary>
    Public Overrides Function Save(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object

        Dim objRecord As New TimeOffPolicyDetial
        Dim objOldRecord As New TimeOffPolicyDetial
        ' Assigning the BaseRecord to a TimeOffPolicyDetial variable converts it at runtime, so a
        ' record of another type throws an InvalidCastException here.
        objRecord = objSave

        If Not objRecord.TimeOffPolicyDetialId.ToString() = "00000000-0000-0000-0000-000000000000" Then
            objOldRecord = MyBase.GetById(objRecord.TimeOffPolicyDetialId.ToString())
            ' Balances are adjusted and saved before the detail row itself is saved at the next
            ' step.
            UpdateEmployeeTimeOffStatus(objOldRecord, objRecord)
        End If
        ' bIsReturnObjectRequired and bIsGuidPK are forwarded unchanged to the base Save.
        objRecord = MyBase.Save(objRecord, bIsReturnObjectRequired, bIsGuidPK)
        Return objRecord

    End Function

    ''' <summary>
    ''' For each employee fetched for the new record's account and policy, takes that employee's
    ''' time-off status for the record's TimeOffTypeId. It shifts Available by the change in
    ''' InitialSetToHours and caps the result at the new MaximumAvailableHour. No status is touched
    ''' when neither of those two fields changed.
    ''' </summary>
    Private Sub UpdateEmployeeTimeOffStatus(ByRef oldPolicy As TimeOffPolicyDetial, ByRef NewPolicy As TimeOffPolicyDetial)
        Dim arrTimeOffPolicyDetial As New ArrayList()
        Dim objTimeOffPolicys As New TimeOffPolicys()
        Dim arrTimeOffPolicy As New ArrayList()
        Dim arrPolicyDetial As New ArrayList()
        Dim objTimeOffPolicyDetials As New TimeOffPolicyDetials()
        Dim arrTimeOffType As New ArrayList()
        Dim objTimeOffTypes As New TimeOffTypes()
        Dim arrEmployee As New ArrayList()
        Dim objEmployees As New Employees()
        Dim arrEmployeeTimeOffStatus As New ArrayList()
        Dim objEmployeeTimeOffStatuss As New EmployeeTimeOffStatuss()
        Dim objEmployee As Employee
        Dim objEmployeeTimeOffStatus As EmployeeTimeOffStatus

        arrTimeOffPolicyDetial = objTimeOffPolicys.GetTimeOffPolicys(True, NewPolicy.TimeOffPolicyId.ToString, "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", NewPolicy.AccountId.ToString, "", "")
        arrTimeOffType = objTimeOffTypes.GetTimeOffTypes(True, "", "", "", "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", NewPolicy.AccountId.ToString, "", "")
        ' Employees.GetEmployees takes a long positional list. The new record's AccountId and
        ' TimeOffPolicyId are its only non-empty string arguments, and their positions decide
        ' which filters they fill, so adding or reordering parameters in that method would shift
        ' them.
        arrEmployee = objEmployees.GetEmployees(True, "", "", "", "", "", "", "", "", "", "", #1/1/1900#, "", "", "", "", "", "", NewPolicy.AccountId.ToString, 0, "", "", "", "", "", "", "", "", NewPolicy.TimeOffPolicyId.ToString, "", "", #1/1/1900#, #1/1/1900#, False, "", "", "", 0D, "", 0D, #1/1/1900#, #1/1/1900#, "", False, "", "", "", #1/1/1900#, "", #1/1/1900#, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")

        For Each objEmployee In arrEmployee
            ' Status rows are looked up per employee by EmployeeId, the record's TimeOffTypeId and
            ' AccountId, with True as the first argument, as in the other searches.
            arrEmployeeTimeOffStatus = objEmployeeTimeOffStatuss.GetEmployeeTimeOffStatuss(True, "", objEmployee.EmployeeId.ToString, NewPolicy.TimeOffTypeId.ToString, 0, 0, 0, "", #1/1/1900#, #1/1/1900#, "", #1/1/1900#, "", NewPolicy.AccountId.ToString, "", "", "", "")
            ' Only the first returned status row is adjusted, and the indexer expects at least one
            ' row to exist for each employee.
            objEmployeeTimeOffStatus = arrEmployeeTimeOffStatus(0)
            ' Or evaluates both comparisons. Changes to any other field, such as EarnHours or
            ' ResetHours, leave balances untouched.
            If Not NewPolicy.MaximumAvailableHour = oldPolicy.MaximumAvailableHour _
                Or Not NewPolicy.InitialSetToHours = oldPolicy.InitialSetToHours Then

                Dim intNewAvailable As Integer = 0
                ' Available 30, old InitialSetToHours 40, new 48 and MaximumAvailableHour 60 give
                ' 30 + 48 - 40 = 38, which is kept. With a new maximum of 35 the result is capped
                ' to 35. If only the maximum changed, the delta is 0 and only the cap applies. The
                ' value is limited from above only.
                intNewAvailable = (objEmployeeTimeOffStatus.Available + NewPolicy.InitialSetToHours - oldPolicy.InitialSetToHours)
                objEmployeeTimeOffStatus.Available += NewPolicy.InitialSetToHours - oldPolicy.InitialSetToHours
                If intNewAvailable > NewPolicy.MaximumAvailableHour Then
                    objEmployeeTimeOffStatus.Available = NewPolicy.MaximumAvailableHour
                End If
                ' Each status is saved inside the loop, one employee at a time, with both flags
                ' True.
                objEmployeeTimeOffStatuss.Save(objEmployeeTimeOffStatus, True, True)
            End If
        Next
    End Sub

#End Region

End Class
