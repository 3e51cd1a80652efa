' Reads and deletes status type rows by assembling SQL text against the table named by the base
' record object. Both lookups share the same filter logic: an optional exact id and an optional
' name substring, joined with and, then ordered by name. GetStatusTypeDataTable also lets callers
' choose columns and add joins, and returns the first table from GetDataSet; GetStatusTypes
' returns whatever Search produces.
Option Strict Off
Imports System.Data.SQLClient


Public Class StatusTypes
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New StatusType)
    End Sub

    Public Function GetStatusTypeDataTable(Optional ByVal gudStatusTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim ds As DataSet
        Dim strSQL As String = ""

        strSQL = " SELECT "

        Dim strTbl As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        ' Nothing selects every column; otherwise names are comma-joined and FROM follows the last
        ' one, so {"Name","StatusTypeId"} gives SELECT Name, StatusTypeId FROM plus the table. An
        ' empty array adds no FROM at all, so pass Nothing to get every column.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName()
        Else

            Dim intCount As Integer = 0
            Dim str As String

            For Each str In strfield
                If intCount = strfield.Count - 1 Then
                    strSQL = strSQL & str & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL = strSQL & str & ", "
                End If
                intCount = intCount + 1
            Next

        End If

        Dim strSql2 As String
        ' Join clauses are appended verbatim between FROM and WHERE, so each must be complete SQL
        ' text.
        If Not strJoin Is Nothing Then
            For Each strSql2 In strJoin
                strSQL = strSQL & " " & strSql2
            Next
        End If

        ' An empty string skips a filter, and Nothing cannot be passed because .Length is read.
        ' Single quotes are doubled so a value like it's stays one literal; both filters give
        ' where T.StatusTypeId = 'x' and T.Name like '%ab%'.
        If gudStatusTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTbl & ".StatusTypeId = '" & Replace(gudStatusTypeId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTbl & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere

        strSQL = strSQL & " ORDER BY " & strTbl & ".Name "

        ds = MyBase.GetDataSet(strSQL)
        Return ds.Tables(0)

    End Function


    Public Function GetStatusTypes(Optional ByVal gudStatusTypeId As String = "", Optional ByVal strName As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim strTbl As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        If gudStatusTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTbl & ".StatusTypeId = '" & Replace(gudStatusTypeId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTbl & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL = strSQL & IIf(strWhere = "", "", " where") & strWhere

        strSQL = strSQL & " ORDER BY " & strTbl & ".Name "

        Return Me.Search(strSQL)

    End Function


    Public Function DeleteStatusType(ByVal intStatusTypeId As String) As Boolean

        Dim strSQL As String

        ' Matches on the record's primary field name; the result is whatever ExecuteSQL reports.
        strSQL = " Delete from " & objBaseRecordObject.GetTableName() & _
               " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intStatusTypeId, "'", "''") & "'"

        Return MyBase.ExecuteSQL(strSQL)

    End Function

End Class
