Imports System.Data.SqlClient
Imports System.Web

''' <summary>
''' Contains the SQL methods for the tblWeekDay table
''' </summary>
Public Class WeekDays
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

         MyBase.New(New WeekDay)

    End Sub

    #End Region

    #Region " Class Method(s) "

    #Region " GetWeekDayTable() "

    ''' <summary>
    ''' Get all the tblWeekDay records as an ArrayList that meet 
    ''' the parameters in the where clause, orderby by SortOrder
    ''' </summary>
    ''' <param name="gudWeekDayId">String</param>
    ''' <param name="strName">String</param>
    ''' <returns>ArrayList</returns>
    Public Function GetWeekDays(Optional ByVal gudWeekDayId As String = "", Optional ByVal strName As String = "") As ArrayList
        ' Both filters must not be Nothing; an empty string skips that filter. Results come back
        ' through Search as an ArrayList.
        Dim strSQL, strWhereClause As String

        'start a basic sql statement

        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim sTableName As String = objBaseRecordObject.GetTableName

        strWhereClause = ""

        'check the parameters and modify the sql accordingly

        If gudWeekDayId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".WeekDayId = '" & gudWeekDayId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            ' This is a substring match, with quotes doubled so the name stays inside the like
            ' '%...%' literal.
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If


        'now add the where clause to sql
        strSQL &= IIf(strWhereClause = "", "", " where") & strWhereClause
        ' Ordered by SortOrder, whereas GetWeekDayDataTable orders by Name.
        strSQL &= " ORDER BY " & sTableName & ".SortOrder "

        'now go get the ArrayList
        Return Search(strSQL)

    End Function

#Region " Data Table Method(s) "
    ''' <summary>
    ''' get all the tblWeekDays data as a data table
    ''' </summary>
    ''' <param name="gudWeekDayId">String</param>
    ''' <param name="strName">String</param>
    ''' <returns>data table</returns>
    Public Function GetWeekDayDataTable(Optional ByVal gudWeekDayId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        ' Builds SELECT, columns, FROM, joins, WHERE, ORDER BY in that order. The filter strings
        ' must not be Nothing.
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
                ' FROM follows only the last column; an empty array leaves the query with no
                ' column list and no FROM.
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
                ' Join entries are added verbatim after FROM, so each must be a whole join clause.
                strSQL &= " " & strJoinItem
            Next
        End If


        'check the parameters and modify the sql accordingly

        If gudWeekDayId.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".WeekDayId = '" & gudWeekDayId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            strWhereClause &= IIf(strWhereClause = "", "", " and ") & " " & sTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If


        'now add the where clause to sql
        strSQL &= IIf(strWhereClause = "", "", " where") & strWhereClause
        ' Sorted by Name, not SortOrder, so rows do not follow the order GetWeekDays uses.
        strSQL &= " ORDER BY " & sTableName & ".Name "

        'now go get the data table
        dtbData = BaseTable.GetDataSet(strSQL).Tables(0)

        Return dtbData

    End Function


#End Region

    #End Region

    #Region " DeleteWeekDay(strId as string) "

    ''' <summary>
    ''' Delete WeekDay by the Id
    ''' </summary>
    ''' <param name="strId">String</param>
    Public Function DeleteWeekDay(ByVal strId As String) As Boolean

        Dim strSQL As String

        ' A Nothing id becomes empty text rather than raising an error.
        strSQL = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & If(strId, "").Replace("'", "''") & "'"

        'execute the sql statement
        Return (ExecuteSQL(strSQL))

    End Function

    #End Region

    #End Region

End Class
