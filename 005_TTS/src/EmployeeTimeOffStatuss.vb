''' <summary>
''' Builds SQL SELECT text for the employee time-off status table from optional filter arguments and
''' runs it through BaseTable, returning either a DataTable or the ArrayList from Search. Both
''' listing methods share the same filter rules: a string filter applies only when non-empty, an
''' integer only when above zero, and a date only when it differs from #1/1/1900#. Each applied
''' filter is joined to the previous one with "and". Name filters match a substring with LIKE
''' through subqueries on the employee, time-off type, status and account tables. By default, rows
''' with one fixed StatusId are left out, and results are sorted by CreationDate;
''' GetAvailableEmployeeTimeOff reads a single Available value for an employee, type and account.
''' </summary>
Public Class EmployeeTimeOffStatuss
    Inherits BaseTable

    ''' <summary>
    ''' The base class receives a new EmployeeTimeOffStatus instance, and the queries below take
    ''' their table name from objBaseRecordObject.GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New(New EmployeeTimeOffStatus)
    End Sub

    ''' <summary>
    ''' Every string argument must be "" rather than Nothing, because .Length is read on each one
    ''' and would throw on Nothing.
    ''' </summary>
    Public Function GetEmployeeTimeOffStatusDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
    Optional ByVal gudEmployeeTimeOffStatusId As String = "" _
 , Optional ByVal gudEmployeeId As String = "" _
 , Optional ByVal gudTimeOffTypeId As String = "" _
 , Optional ByVal intEarned As Int32 = 0 _
 , Optional ByVal intConsumed As Int32 = 0 _
 , Optional ByVal intAvailable As Int32 = 0 _
 , Optional ByVal gudStatusId As String = "" _
 , Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900# _
 , Optional ByVal dtCreationDate As DateTime = #1/1/1900# _
 , Optional ByVal gudCreatedById As String = "" _
 , Optional ByVal dtModificationDate As DateTime = #1/1/1900# _
 , Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strTimeOffType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strQuery As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strCondition As String = ""
        ' With strfield set to {"A", "B"}, the loop gives " SELECT A, B FROM <table>". FROM is
        ' added only when the last entry is reached, so a non-Nothing array needs at least one
        ' entry to yield a FROM clause.
        If strfield Is Nothing Then
            strQuery = strQuery + " * FROM " + objBaseRecordObject.GetTableName()
        Else
            Dim index As Integer = 0
            For Each s As String In strfield
                If index = strfield.Count - 1 Then
                    strQuery = strQuery + s + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    strQuery = strQuery + s + ", "
                End If
                index = index + 1

            Next
        End If

        ' Join fragments go after FROM and before WHERE, each with a leading space, and are used
        ' exactly as given.
        If Not strJoin Is Nothing Then
            For Each s As String In strJoin
                strQuery = strQuery + " " + s
            Next
        End If

        ' Every condition names strTableName before the column, so the reference stays unambiguous
        ' when strJoin brings in tables that share column names. Single quotes are doubled so the
        ' value stays inside its SQL string literal.
        If gudEmployeeTimeOffStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffStatusId = '" & Replace(gudEmployeeTimeOffStatusId, "'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If
        If gudTimeOffTypeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimeOffTypeId = '" & Replace(gudTimeOffTypeId, "'", "''") & "'"
        End If
        ' Numeric filters are used only when positive, so a caller cannot filter for a stored 0 or
        ' a negative value. The number is written without quotes.
        If intEarned > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".Earned = " & intEarned & ""
        End If
        If intConsumed > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".Consumed = " & intConsumed & ""
        End If
        If intAvailable > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".Available = " & intAvailable & ""
        End If
        If gudStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        ' #1/1/1900# acts as the "no filter" marker, so that exact date cannot itself be searched
        ' for. Other dates are formatted by Utilities.SqlDate and matched for exact equality.
        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        ' The employee match runs against FirstName and LastName joined by one space. For example,
        ' "n S" matches a row with FirstName "Ann" and LastName "Smith".
        If strEmployee.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If
        If strTimeOffType.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" & Replace(strTimeOffType, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' Defaults to True, which removes rows whose StatusId equals this fixed id. The call adds
        ' " and " only when some other filter came before.
        If bWithOutDelete Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' WHERE is added only when at least one condition exists. With gudEmployeeId "E1",
        ' intEarned 5 and the default exclusion, the result is " where  <table>.EmployeeId = 'E1'
        ' and  <table>.Earned = 5 and  <table>.StatusId  <> '…'".
        strQuery += IIf(strCondition = "", "", " where") + strCondition
        ' No direction is given, so the sort is ascending by CreationDate.
        strQuery += " ORDER BY " & strTableName & ".CreationDate "
        ' Only the first table of the returned DataSet is used.
        Dim _reader As DataSet = BaseTable.GetDataSet(strQuery)
        Dim _DataTable As DataTable = _reader.Tables(0)
        Return _DataTable
    End Function

    ''' <summary>
    ''' Returns the Available value of the first matching row as a String, or "" when no row matches
    ''' the type, employee, account and the fixed StatusId below.
    ''' </summary>
    Public Function GetAvailableEmployeeTimeOff(ByVal gudTimeOffTypeId As String, ByVal gudEmployeeId As String, ByVal gudAccountId As String) As String
        Dim _DataTable As DataTable
        Dim result As String = ""
        Dim query As String
        ' This query names tblEmployeeTimeOffStatus directly instead of using GetTableName, and it
        ' keeps only rows with this one fixed StatusId.
        query = "select Available  from tblEmployeeTimeOffStatus where TimeOffTypeId = '" & Replace(gudTimeOffTypeId, "'", "''") & "' and EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "' and AccountId ='" & Replace(gudAccountId, "'", "''") & "' and StatusId= 'ac0122d5-3eb2-4d37-adc4-ec6210805968' "
        Dim _reader As DataSet = BaseTable.GetDataSet(query)
        _DataTable = _reader.Tables(0)

        ' When more than one row matches, only the first is read, in whatever order the database
        ' returns it, since the query has no ORDER BY.
        If _DataTable.Rows.Count > 0 Then
            result = _DataTable.Rows(0)("Available")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Takes the same filters as GetEmployeeTimeOffStatusDataTable, without the column list and
    ''' joins, and returns the ArrayList produced by Search rather than a DataTable.
    ''' </summary>
    Public Function GetEmployeeTimeOffStatuss(Optional ByVal bWithOutDelete As Boolean = True, _
    Optional ByVal gudEmployeeTimeOffStatusId As String = "" _
 , Optional ByVal gudEmployeeId As String = "" _
 , Optional ByVal gudTimeOffTypeId As String = "" _
 , Optional ByVal intEarned As Int32 = 0 _
 , Optional ByVal intConsumed As Int32 = 0 _
 , Optional ByVal intAvailable As Int32 = 0 _
 , Optional ByVal gudStatusId As String = "" _
 , Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900# _
 , Optional ByVal dtCreationDate As DateTime = #1/1/1900# _
 , Optional ByVal gudCreatedById As String = "" _
 , Optional ByVal dtModificationDate As DateTime = #1/1/1900# _
 , Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strTimeOffType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        ' Always selects every column of the single table, so joins cannot be added here.
        Dim strQuery As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strCondition As String = ""

        ' These conditions repeat the DataTable builder one for one, so a change to a filter rule
        ' must be made in both methods to keep them in agreement.
        If gudEmployeeTimeOffStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeTimeOffStatusId = '" & Replace(gudEmployeeTimeOffStatusId, "'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If
        If gudTimeOffTypeId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimeOffTypeId = '" & Replace(gudTimeOffTypeId, "'", "''") & "'"
        End If
        If intEarned > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".Earned = " & intEarned & ""
        End If
        If intConsumed > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".Consumed = " & intConsumed & ""
        End If
        If intAvailable > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".Available = " & intAvailable & ""
        End If
        If gudStatusId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        ' This is the same substring match on FirstName plus LastName used by the DataTable
        ' variant.
        If strEmployee.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If
        If strTimeOffType.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".TimeOffTypeId in (Select TimeOffTypeId from tblTimeOffType where Name like '%" & Replace(strTimeOffType, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strCondition += IIf(strCondition = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' Unless the caller passes False, this excludes the same fixed StatusId as the DataTable
        ' variant.
        If bWithOutDelete Then
            strCondition += IIf(strCondition = "", "", " and ")
            strCondition += " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        strQuery += IIf(strCondition = "", "", " where") + strCondition
        strQuery += " ORDER BY " & strTableName & ".CreationDate "
        ' Search receives the finished SQL text, and its result is returned unchanged.
        Return Me.Search(strQuery)
    End Function

End Class
