''' <summary>
''' Builds SQL text for the table named by the EmployeePic record given to the base constructor, and
''' passes it to the BaseTable helpers: GetDataSet for a DataTable, Search for an ArrayList of
''' records, and ExecuteSQL for the delete. Both query methods build the same WHERE clause from four
''' optional filters. Two are exact id matches and two are name substring lookups through
''' subqueries, and every non-empty filter is joined with and. Each filter value has its single
''' quotes doubled before it is placed in quotes.
''' </summary>
Public Class EmployeePics
    Inherits BaseTable
    Public Sub New()
        ' The EmployeePic instance becomes objBaseRecordObject, which supplies the table and
        ' primary field names that every query here uses.
        MyBase.New(New EmployeePic)
    End Sub
    Public Overloads Function GetEmployeePicDataTable(Optional ByVal gudEmployeeId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim objDataTable As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""
        ' With no field list the query selects every column; otherwise the fields are joined with
        ' commas and FROM follows the last one, so {"A","B"} gives SELECT A, B FROM and the table
        ' name.
        If (strfield Is Nothing) Then
            strSQL &= " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim intFieldIndex As Integer = 0
            For Each strfld In strfield
                If intFieldIndex = strfield.Count - 1 Then
                    strSQL &= strfld & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strSQL &= strfld & ", "
                End If
                intFieldIndex += 1
            Next
        End If
        ' Join clauses are appended as written between FROM and WHERE, so each one must be a
        ' complete clause with its own ON condition.
        If Not (strJoin Is Nothing) Then
            For Each strjoinTable In strJoin
                strSQL &= " " & strjoinTable
            Next
        End If
        ' An empty filter is skipped, and a Nothing argument fails on Length; employee id X plus
        ' account name Y gives where Table.EmployeeId = 'X' and Table.AccountId in (...).
        If gudEmployeeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeId = '" + Replace(gudEmployeeId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If strEmployee.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            ' Matches the substring against first and last name joined by a space, so Ann Lee is
            ' found by nn L.
            strCriteria &= " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strEmployee, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        ' WHERE is added only when some filter was set; each criterion starts with a space, which
        ' separates it from the keyword.
        strSQL += IIf(strCriteria = "", "", " where") + strCriteria
        objDataTable = MyBase.GetDataSet(strSQL).Tables(0)
        Return objDataTable
    End Function
    Public Overloads Function GetEmployeePics(Optional ByVal gudEmployeeId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName()
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName()
        Dim strCriteria As String = ""
        If gudEmployeeId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeId = '" + Replace(gudEmployeeId, "'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId = '" + Replace(gudAccountId, "'", "''") + "'"
        End If
        If strEmployee.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" + Replace(strEmployee, "'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strCriteria += IIf(strCriteria = "", "", " and ")
            strCriteria &= " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + Replace(strAccount, "'", "''") + "%')"
        End If
        strSQL += IIf(strCriteria = "", "", " where") + strCriteria
        ' Uses the same filters but always selects all columns with no joins.
        Return MyBase.Search(strSQL)
    End Function
    Public Function DeleteEmployeePic(ByVal intEmployeeId As String) As Boolean
        ' Deletes by the primary field the EmployeePic record reports and returns ExecuteSQL's
        ' Boolean.
        Dim strSQL As String = " Delete from " + Me.objBaseRecordObject.GetTableName + " where " + Me.objBaseRecordObject.GetPrimaryFieldName + " = '" + Replace(intEmployeeId, "'", "''") + "'"
        Return ExecuteSQL(strSQL)
    End Function
End Class
