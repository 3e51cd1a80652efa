''' <summary>
''' Runs queries for monthly packages as SQL text through the inherited Search. The constructor
''' hands a new MonthlyPackage to BaseTable, and the query reads its table name from
''' objBaseRecordObject.
''' </summary>
Public Class MonthlyPackages
    Inherits BaseTable
#Region " Constructors "

    Public Sub New()
        MyBase.New(New MonthlyPackage())
    End Sub

#End Region 'Constructors

    ''' <summary>
    ''' Doubles single quotes for use inside quoted SQL literals; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return If(strValue, "").Replace("'", "''")
    End Function

#Region "GetMonthlyPackages"
    ''' <summary>
    ''' Each non-empty argument adds one condition: an exact id match or a substring Name match,
    ''' joined with and. Rows are sorted by OrderBy, and with no arguments every package is
    ''' returned.
    ''' </summary>
    Public Function GetMonthlyPackages(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudMonthlyPackageId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()

        Dim strTable As String = objBaseRecordObject.GetTableName()
        Dim strWhereClause As String = ""

        'Search by MonthlyPackageId
        If gudMonthlyPackageId.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".MonthlyPackageId = '" & EscapeSql(gudMonthlyPackageId) & "'"
        End If 'Search by MonthlyPackageId

        'Search by Name
        If strName.Length > 0 Then
            strWhereClause = strWhereClause & IIf(strWhereClause = "", "", " and ") & " " & strTable & ".Name like '%" & EscapeSql(strName) & "%'"
        End If 'Search by Name

        strSQL = strSQL & IIf(strWhereClause = "", "", " where") & strWhereClause

        strSQL += " Order By OrderBy"
        GetMonthlyPackages = Search(strSQL)

    End Function 'GetMonthlyPackages
#End Region

End Class
