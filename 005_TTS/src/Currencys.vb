Imports System.Data
Imports System.Data.SqlClient
Imports TTSL
''' <summary>
''' Query and delete helper for the currency table; every SQL string takes its table and key names
''' from objBaseRecordObject, which is the record object set up through the Currency instance passed
''' to the base constructor.
''' </summary>
Public Class Currencys
    Inherits BaseTable
    Public Sub New()
        MyBase.New(New Currency)
    End Sub
    ''' <summary>
    ''' Builds the SELECT step by step: the column list, then any join clauses, then the optional
    ''' filters, then the ordering. The result is the first table of the returned DataSet. For
    ''' example, with strfield {"Name","Symbol"} and only strName "eu", the SQL is " SELECT Name,
    ''' Symbol FROM &lt;table&gt;  where &lt;table&gt;.Name like '%eu%' ORDER BY &lt;table&gt;.Name
    ''' ".
    ''' </summary>
    Public Function GetCurrencyDataTable(Optional ByVal gudCurrencyId As String = "", Optional ByVal strName As String = "", Optional ByVal strSymbol As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim strSQL As String
        Dim strfieldstr As String
        strSQL = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName

        Dim strWhere As String = ""

        ' When no column list is given, all columns are selected.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim i As Integer = 0
            For Each itm In strfield
                strfieldstr = itm
                ' The last field gets the FROM clause instead of a trailing comma, so the list
                ' never ends in ", ".
                If i = strfield.Count - 1 Then
                    strSQL &= strfieldstr & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL &= strfieldstr & ", "
                End If
                i = i + 1
            Next
        End If
        ' Join clauses are appended word for word and in order. They must come after FROM and
        ' before WHERE, which is why they are added here.
        If Not strJoin Is Nothing Then
            Dim strjoinstr As String
            For Each itm In strJoin
                strjoinstr = itm
                strSQL &= " " & strjoinstr
            Next
        End If

        ' Each filter is skipped when its string is empty. The id is an exact match, while name
        ' and symbol are substring LIKE matches, and single quotes are doubled. Only the first
        ' condition goes in without " and ".
        If gudCurrencyId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTable & ".CurrencyId = '" & Replace(gudCurrencyId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If strSymbol.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTable & ".Symbol like '%" & Replace(strSymbol, "'", "''") & "%'"
        End If

        ' " where" is added only if at least one filter produced a condition.
        strSQL &= IIf(strWhere = "", "", " where") & strWhere

        ' The sort column is qualified with the table name, which keeps it unambiguous when a join
        ' brings in another Name column.
        strSQL &= " ORDER BY " & strTable & ".Name "
        dt = GetDataSet(strSQL).Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Uses the same filters and ordering as GetCurrencyDataTable, but always selects every column
    ''' with no joins. The rows come back through Search as an ArrayList.
    ''' </summary>
    Public Function GetCurrencys(Optional ByVal gudCurrencyId As String = "", Optional ByVal strName As String = "", Optional ByVal strSymbol As String = "") As ArrayList
        Dim strSQL As String
        strSQL = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName

        Dim strWhere As String = ""

        If gudCurrencyId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTable & ".CurrencyId = '" & Replace(gudCurrencyId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTable & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If strSymbol.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTable & ".Symbol like '%" & Replace(strSymbol, "'", "''") & "%'"
        End If

        strSQL &= IIf(strWhere = "", "", " where") & strWhere

        strSQL &= " ORDER BY " & strTable & ".Name "
        Return Search(strSQL)
    End Function
    ''' <summary>
    ''' Deletes rows whose primary key column equals strId, with single quotes doubled, and returns
    ''' whatever ExecuteSQL reports.
    ''' </summary>
    Public Function DeleteCurrency(ByVal strId As String) As Boolean
        Dim strSQL As String
        strSQL = " Delete from " & objBaseRecordObject.GetTableName & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(strId, "'", "''") & "'"
        Return ExecuteSQL(strSQL)
    End Function

End Class
