' Builds SELECT and DELETE statements as text for the table named by objBaseRecordObject, then
' runs them through the inherited GetDataSet, Search and ExecuteSQL. Both query methods share the
' same optional filters on CountryId and Name. Each filter value has its single quotes doubled so
' it stays inside its quoted literal, and both queries always sort by Name.
Imports TTSL

Public Class Countrys
    Inherits BaseTable


    ''' <summary>
    ''' Hands BaseTable a new Country instance; the table and key names read in the methods below
    ''' come from objBaseRecordObject.
    ''' </summary>
    Public Sub New()
        MyBase.New(New Country)
    End Sub

    ''' <summary>
    ''' Joins strfield with commas and adds FROM after the last entry, so {"A","B"} gives " SELECT
    ''' A, B FROM T". Each strJoin text is appended after that and before the WHERE, and the first
    ''' table of the returned data set is the result.
    ''' </summary>
    Public Function GetCountryDataTable(Optional ByVal gudCountryId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, _
        Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim Sql As String = " SELECT "
        Dim TableName As String = objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""
        If (strfield Is Nothing) Then
            Sql &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intindex As Integer = 0
            For Each strF In strfield
                If intindex = (strfield.Count - 1) Then
                    Sql &= strF & " FROM " & objBaseRecordObject.GetTableName
                Else
                    Sql &= strF & ", "
                End If
                intindex += 1
            Next
        End If
        If Not (strJoin Is Nothing) Then
            For Each strJ In strJoin
                Sql &= " " & strJ
            Next
        End If
        If gudCountryId.Length > 0 Then
            strCriteria &= IIf(strCriteria = "", "", " and ") & " " & TableName & ".CountryId = '" & gudCountryId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strCriteria &= IIf(strCriteria = "", "", " and ") & " " & TableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        ' With both filters the tail reads " where  T.CountryId = 'x' and  T.Name like '%ab%'";
        ' with neither filter no WHERE is added at all.
        Sql = Sql & IIf(strCriteria = "", "", " where") & strCriteria
        Sql &= " ORDER BY " & TableName & ".Name "
        Return GetDataSet(Sql).Tables(0)
    End Function

    ''' <summary>
    ''' Uses the same filters as GetCountryDataTable but always selects every column with no joins,
    ''' and returns whatever Search yields.
    ''' </summary>
    Public Function GetCountrys(Optional ByVal gudCountryId As String = "", Optional ByVal strName As String = "") As Collections.ArrayList
        Dim Sql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim TableName As String = objBaseRecordObject.GetTableName
        Dim strCriteria As String = ""

        If gudCountryId.Length > 0 Then
            strCriteria &= IIf(strCriteria = "", "", " and ") & " " & TableName & ".CountryId = '" & gudCountryId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strCriteria &= IIf(strCriteria = "", "", " and ") & " " & TableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If
        Sql = Sql & IIf(strCriteria = "", "", " where") & strCriteria
        Sql &= " ORDER BY " & TableName & ".Name "

        Return Search(Sql)
    End Function

    Public Function DeleteCountry(ByVal strId As String) As Boolean
        Dim Sql As String
        Sql = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & strId.Replace("'", "''") & "'"
        Return ExecuteSQL(Sql)
    End Function

End Class
