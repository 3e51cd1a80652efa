Imports Encryption
Imports System.Data.SqlClient

''' <summary>
''' Query and delete helpers for one table. Each statement is built as text here and run through the
''' inherited GetDataSet, Search or ExecuteSQL.
''' </summary>
Public Class SortTaskBys
  Inherits BaseTable

  Sub New()
    MyBase.New(New SortTaskBy)
  End Sub

  ''' <summary>
  ''' The statement is built in this order: SELECT list, FROM, joins, WHERE, then ORDER BY Name. The
  ''' first table of the resulting DataSet is returned. An empty string argument adds no condition,
  ''' while Nothing would fail on .Length.
  ''' </summary>
  Public Function GetSortTaskByDataTable(Optional ByVal gudSortTaskById As String = "", Optional ByVal strName As String = "", _
                                         Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable

    Dim strSQL As String = " SELECT "
    Dim strTableName As String = objBaseRecordObject.GetTableName

    Dim strWhere As String = ""


    If strfield Is Nothing Then
      strSQL += " * FROM " + objBaseRecordObject.GetTableName
    Else
      Dim intCount As Integer = 0
      For Each f As String In strfield
        ' FROM is added only after the last field, so strfield needs at least one entry. Fields
        ' "a" and "b" give " SELECT a, b FROM " followed by the table name.
        If intCount = strfield.Count - 1 Then
          strSQL += f + " FROM " + objBaseRecordObject.GetTableName
        Else
          strSQL += f + ", "
        End If
        intCount += 1
      Next
    End If

    If Not strJoin Is Nothing Then
      For Each str As String In strJoin
        strSQL += " " + str
      Next
    End If


    If gudSortTaskById.Length > 0 Then
      ' Doubling single quotes keeps the value inside the SQL literal. The first condition gets no
      ' " and " in front of it; later ones do.
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".SortTaskById = '" + Replace(gudSortTaskById, "'", "''") + "'"
    End If

    If strName.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
    End If

    strSQL += IIf(strWhere = "", "", " where") + strWhere

    strSQL += " ORDER BY " + strTableName + ".Name "

    Return GetDataSet(strSQL).Tables(0)

  End Function

  ''' <summary>
  ''' Uses the same filters as GetSortTaskByDataTable, but always selects every column and hands the
  ''' text to Search, returning its ArrayList.
  ''' </summary>
  Public Function GetSortTaskBys(Optional ByVal gudSortTaskById As String = "", Optional ByVal strName As String = "") As ArrayList
    Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
    Dim strTableName As String = objBaseRecordObject.GetTableName

    Dim strWhere As String = ""

    If gudSortTaskById.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".SortTaskById = '" + Replace(gudSortTaskById, "'", "''") + "'"
    End If

    If strName.Length > 0 Then
      strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".Name like '%" + Replace(strName, "'", "''") + "%'"
    End If

    strSQL += IIf(strWhere = "", "", " where") + strWhere

    strSQL += " ORDER BY " + strTableName + ".Name "

    Return Search(strSQL)
  End Function

  ''' <summary>
  ''' Deletes by the table's primary-key field and returns ExecuteSQL's Boolean result.
  ''' </summary>
  Public Function DeleteSortTaskBy(ByVal strId As String) As Boolean
    Dim strSQL As String
    strSQL = " Delete from " + objBaseRecordObject.GetTableName + " where " + objBaseRecordObject.GetPrimaryFieldName + " = '" + Replace(strId, "'", "''") + "'"
    Return ExecuteSQL(strSQL)
  End Function
End Class
