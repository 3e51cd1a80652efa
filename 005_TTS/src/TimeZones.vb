Imports System.Data.SqlClient

''' <summary>
''' Contains the SQL methods for the tblTimeZone table
''' </summary>
Public Class TimeZones
    Inherits BaseTable

    #Region " Class Variable(s) "

    #End Region

#Region " Class Propertie(s) "

#End Region

#Region " Constructor(s) "

    ''' <summary>
    ''' Base New Method
    ''' </summary>
    Public Sub New()

         MyBase.New(New TimeZone)

    End Sub

#End Region

#Region " Class Method(s) "

#Region " Data Table Method(s) "
    ''' <summary>
    ''' get all the tblTimeZones data as a data table
    ''' </summary>
    ''' <param name="gudTimeZoneId">String</param>
    ''' <param name="strName">String</param>
    ''' <param name="byValue">Byte</param>
    ''' <returns>data table</returns>
    Public Function GetTimeZoneDataTable(Optional ByVal gudTimeZoneId As String = "", Optional ByVal strName As String = "", Optional ByVal byValue As Byte = 0, Optional ByVal byValueMin As Byte = 0, Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        ' Builds the query in the order SELECT, columns, FROM, joins, WHERE, ORDER BY. The string
        ' filters must not be Nothing, because .Length is read on them. An empty string or a zero
        ' byte skips that filter, so a value of 0 can never be filtered on.
        Dim dtbData As DataTable
        Dim strSQL, strWhereClause As String
        Dim strFieldItem, strJoinItem As String

        strSQL = " SELECT "

        strWhereClause = ""
        'start a basic sql statement

        Dim sTableName As String = objBaseRecordObject.GetTableName

        If IsNothing(strfield) Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            Dim i As Integer = 0
            For Each strFieldItem In strfield
                ' Only the last column is followed by FROM. For example, {"Name","TimeZoneValue"}
                ' gives SELECT Name, TimeZoneValue FROM tblTimeZone. An empty array adds neither
                ' columns nor FROM.
                If i = strfield.Count - 1 Then
                    strSQL &= strFieldItem & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strSQL &= strFieldItem & ", "
                End If
                i = i + 1
            Next
        End If


        If Not IsNothing(strJoin) Then
            For Each strJoinItem In strJoin
                ' Each join entry is added as given, after FROM and before WHERE, so it must be a
                ' complete join clause.
                strSQL &= " " & strJoinItem
            Next
        End If


        'check the parameters and modify the sql accordingly

        If gudTimeZoneId.Length > 0 Then
            ' The first condition gets no leading "and"; each later one is joined with "and".
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".TimeZoneId = '" & gudTimeZoneId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            ' This is a substring match. Quotes are doubled so the text stays in one literal:
            ' O'Neil becomes like '%O''Neil%'.
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If


        If byValue > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".Value = " & byValue & ""
        End If

        If byValueMin > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".ValueMin = " & byValueMin & ""
        End If

        'now add the where clause to sql
        strSQL &= IIf(strWhereClause = "", "", " where") & strWhereClause
        ' The Name ordering is added with or without filters.
        strSQL &= " ORDER BY " & sTableName & ".Name "

        'now go get the data table
        dtbData = BaseTable.GetDataSet(strSQL).Tables(0)

        Return dtbData

    End Function


#End Region

#Region " GetTimeZones "

    ''' <summary>
    ''' Get all the TimeZones as an array of objects
    ''' </summary>
    Public Function GetTimeZones(Optional ByVal gudTimeZoneId As String = "", Optional ByVal strName As String = "", Optional ByVal byValue As Byte = 0, Optional ByVal byValueMin As Byte = 0) As ArrayList
        ' Same filters as GetTimeZoneDataTable, but it always selects every column with no joins
        ' and returns records through Search.
        Dim strSQL, strWhereClause As String

        'start a basic sql statement

        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim sTableName As String = objBaseRecordObject.GetTableName

        strWhereClause = ""

        'check the parameters and modify the sql accordingly

        If gudTimeZoneId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".TimeZoneId = '" & gudTimeZoneId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If


        If byValue > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".Value = " & byValue & ""
        End If

        If byValueMin > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".ValueMin = " & byValueMin & ""
        End If

        'now add the where clause to sql
        strSQL &= IIf(strWhereClause = "", "", " where") & strWhereClause
        strSQL &= " ORDER BY " & sTableName & ".Name "

        'now go get the ArrayList
        Return Search(strSQL)

    End Function

#End Region

#Region " DeleteTimeZone(intTimeZoneId as string) "

    ''' <summary>
    ''' Delete TimeZone by TimeZoneId field
    ''' </summary>
    ''' <param name="intTimeZoneId">String</param>
    Public Function DeleteTimeZone(ByVal intTimeZoneId As String) As Boolean

        Dim strSQL As String

        ' Nothing becomes an empty id instead of throwing. The Boolean returned is whatever
        ' ExecuteSQL returns.
        strSQL = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & If(intTimeZoneId, "").Replace("'", "''") & "'"

        'execute the sql statement
        Return (ExecuteSQL(strSQL))

    End Function

#End Region

#End Region

End Class
