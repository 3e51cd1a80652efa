''' <summary>
''' Looks up and deletes prefix rows by composing SQL strings for the inherited GetDataSet, Search
''' and ExecuteSQL. A Prefix instance goes to the base constructor, and the table and key names come
''' from objBaseRecordObject. Only the id and Name can be used as filters, and results are ordered
''' by Name.
''' </summary>
Public Class Prefixs
    Inherits TTS.BaseTable

    Public Sub New()
        MyBase.New(New Prefix)
    End Sub

    Function GetPrefixDataTable(Optional ByVal gudPrefixId As String = "",
        Optional ByVal strName As String = "",
        Optional ByVal strfield() As String = Nothing,
        Optional ByVal strJoin() As String = Nothing) As DataTable

        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""
        Dim i As Integer = 0
        ' A Nothing strfield selects every column. Otherwise the names are comma-separated and
        ' FROM is written after the last one.
        If strfield Is Nothing Then
            strSQL += " * FROM " + objBaseRecordObject.GetTableName()
        Else
            For Each str As String In strfield
                If i = strfield.Count - 1 Then
                    strSQL &= str + " FROM " + objBaseRecordObject.GetTableName()
                Else
                    strSQL &= str + ", "
                End If
                i += 1
            Next
        End If

        ' The join text is added unchanged, each piece preceded by a space, before the where
        ' clause.
        If Not strJoin Is Nothing Then
            For Each strTemp As String In strJoin
                strSQL &= " " & strTemp
            Next
        End If

        ' An empty string skips the filter. Nothing would fail at Length. Quotes in the id are
        ' doubled.
        If gudPrefixId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".PrefixId = '" & Replace(gudPrefixId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            ' Name is a substring match, so B finds any name containing B.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL += IIf(strWhere = "", "", " where") + strWhere

        strSQL += " ORDER BY " & strTableName & ".Name "

        'Send sql to dataset, and return Prefix data table
        GetPrefixDataTable = GetDataSet(strSQL).Tables(0)

    End Function

    ''' <summary>
    ''' Same filtering as GetPrefixDataTable, without column or join options; the rows come back
    ''' through Search as an ArrayList.
    ''' </summary>
    Function GetPrefixs(Optional ByVal gudPrefixId As String = "",
        Optional ByVal strName As String = "") As ArrayList

        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName()
        Dim strTableName As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        If gudPrefixId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".PrefixId = '" & Replace(gudPrefixId, "'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL += IIf(strWhere = "", "", " where") + strWhere

        strSQL += " ORDER BY " & strTableName & ".Name "

        GetPrefixs = Search(strSQL)

    End Function

    ''' <summary>
    ''' Removes rows whose primary key field equals strId and returns what ExecuteSQL reports.
    ''' </summary>
    Public Function DeletePrefix(ByVal strId As String) As Boolean

        Dim strSQL As String
        strSQL = " Delete from " + objBaseRecordObject.GetTableName() + " where " + objBaseRecordObject.GetPrimaryFieldName() + " = '" + Replace(strId, "'", "''") + "'"
        DeletePrefix = ExecuteSQL(strSQL)

    End Function

End Class
