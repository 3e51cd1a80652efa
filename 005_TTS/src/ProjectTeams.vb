Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.String

''' <summary>
''' Builds filtered SELECT statements against the table named by the base record object. Results
''' come back either as a DataTable or as the ArrayList produced by the inherited Search. Each
''' non-empty filter argument adds one condition joined by " and ", so a row must match every filter
''' that was given.
''' </summary>
Public Class ProjectTeams
    Inherits BaseTable
    'This Collection Inherits from Base Table
    '-- Creates instance of ProjectTeam and sets it as the basic object for this collection object.
    Public Sub New()
        MyBase.New(New ProjectTeam)
    End Sub

    '-- Doubles single quotes so a value can be placed inside a SQL string literal.
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        ' Example: "O'Neil" becomes "O''Neil", so the quote stays inside the literal instead of
        ' closing it. Every string filter in both query builders passes through here before being
        ' wrapped in single quotes.
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parameters left at their defaults add nothing to the WHERE clause: empty strings and the
    ''' date #1/1/1900# mean "no filter". As a result, a real value of 1 January 1900 cannot be
    ''' searched for. strfield and strJoin let the caller choose the columns and append join text;
    ''' apart from these, the filtering mirrors GetProjectTeams.
    ''' </summary>
    Public Function GetProjectTeamDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectTeamId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional strfield() As String = Nothing, Optional strJoin() As String = Nothing) As DataTable
        Dim strSQL As String
        strSQL = " SELECT "
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strWhereClause As String = ""
        '-- Choose fields
        If strfield Is Nothing Then
            ' With no field list, every column is selected, including columns from any tables
            ' joined below.
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intFieldCounter As Integer = 0
            For Each strFieldName As String In strfield
                ' The last field is followed by " FROM table" instead of a comma; for example,
                ' {"ProjectId","EmployeeId"} yields " SELECT ProjectId, EmployeeId FROM " plus the
                ' table name.
                If intFieldCounter = strfield.Count - 1 Then
                    strSQL = strSQL & strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & strFieldName & ", "
                End If
                intFieldCounter = intFieldCounter + 1
            Next
        End If

        ' Join strings are appended verbatim after FROM and before WHERE, so each must be a
        ' complete join clause. The filters below qualify their columns with the table name so
        ' they stay unambiguous when joined tables share column names.
        If Not strJoin Is Nothing Then
            For Each strJn As String In strJoin
                strSQL = strSQL & " " & strJn
            Next
        End If

        ' Each condition starts with a space, and " and " is inserted only when strWhereClause
        ' already holds a condition. For example, ProjectId "P1" plus the default status exclusion
        ' gives " tbl.ProjectId = 'P1' and  tbl.StatusId  <> '...'".
        If gudProjectTeamId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ProjectTeamId = '" & EscapeSql(gudProjectTeamId) & "'"
        End If

        If gudProjectId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If

        If gudEmployeeId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If

        ' Dates are compared for exact equality after formatting by Utilities.SqlDate, so whether
        ' a time part has to match depends on that formatting.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        ' Name filters match by substring: the text is wrapped in % wildcards and checked against
        ' the related table, and the row's id must be among the ids that match. If no related row
        ' matches, the whole query returns no rows.
        If strProject.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If

        If strEmployee.Length > 0 Then
            ' The employee text is matched against first and last name joined by one space, so a
            ' search such as "Ann Lee" can match across both columns.
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' With the default True, rows whose StatusId equals this fixed identifier are dropped even
        ' when no other filter is given; pass False to include them. This condition is always
        ' added last, after every other filter.
        If bWithOutDelete Then
            strWhereClause = strWhereClause + IIf(strWhereClause = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" has no trailing space; the leading space of the first condition separates the
        ' two. When no condition was added, no WHERE is emitted and all rows are returned.
        strSQL = strSQL + IIf(strWhereClause = "", "", " where") + strWhereClause

        ' Rows are returned newest first by CreationDate. Only the first table of the data set
        ' returned by GetDataSet is handed back to the caller.
        strSQL = strSQL + " ORDER BY " + strTableName + ".CreationDate  DESC"
        '-- Create the data table by querying the database.
        GetProjectTeamDataTable = GetDataSet(strSQL).Tables(0)
    End Function
    'Finds and returns a collection of ProjectTeam objects whose attributes match the passed criteria.
    Public Function GetProjectTeams(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudProjectTeamId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strProject As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        ' Uses the same filter logic as GetProjectTeamDataTable, but always selects every column
        ' with no joins, and passes the SQL to the inherited Search, whose ArrayList is returned.
        ' A change to any filter should be made in both methods so the two stay consistent.
        Dim strSelect As String
        strSelect = " SELECT * FROM " + objBaseRecordObject.GetTableName
        Dim strTableName As String
        strTableName = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudProjectTeamId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectTeamId = '" & EscapeSql(gudProjectTeamId) & "'"
        End If

        If gudProjectId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If

        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & EscapeSql(gudEmployeeId) & "'"
        End If

        If gudStatusId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        ' The same substring subquery as in GetProjectTeamDataTable: a project name containing the
        ' text qualifies its ProjectId, and no matching project means no rows.
        If strProject.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If

        If strEmployee.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strEmployee) & "%')"
        End If

        If strStatus.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If

        If strAccount.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' The same fixed-StatusId exclusion as in GetProjectTeamDataTable, applied by default and
        ' placed after all other conditions.
        If bWithOutDelete Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' When no condition was added, no WHERE clause is emitted and every row of the table is
        ' selected.
        strSelect = strSelect + IIf(strWhere = "", "", " where") + strWhere
        strSelect = strSelect + " ORDER BY " + strTableName + ".CreationDate  DESC"
        ' Search receives the complete statement, including ORDER BY, so the list it returns
        ' follows descending CreationDate if Search preserves the query order.
        GetProjectTeams = Search(strSelect)

    End Function


End Class
