Imports System.Data
Imports TTSL

''' <summary>
''' Query and delete helpers for the clock-format table. Its name and key column come from the
''' TimeEntryClockFormat passed to the base constructor.
''' </summary>
Public Class TimeEntryClockFormats
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New TimeEntryClockFormat)
    End Sub

    ''' <summary>
    ''' Only two filters exist, an exact id and a partial name match. Empty strings skip them, and
    ''' Nothing must not be passed for either, since .Length is read.
    ''' </summary>
    Public Function GetTimeEntryClockFormatDataTable(Optional ByVal gudTimeEntryClockFormatId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dtMyDataTable As DataTable

        Dim strSQL As String = " SELECT "
        Dim TableName As String = Me.objBaseRecordObject.GetTableName
        Dim strCondition As String = ""

        ' The column list is built the same way as for tax zones: Nothing gives *, otherwise names
        ' are comma-joined and FROM follows the last one.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim i As Integer = 0
            For Each fieldname As String In strfield
                If i = strfield.Count - 1 Then
                    strSQL &= fieldname & " FROM " & Me.objBaseRecordObject.GetTableName
                Else
                    strSQL &= fieldname & ", "
                End If
                i += 1
            Next
        End If
        ' Joins are appended before WHERE, and filter columns are prefixed with TableName so they
        ' stay unambiguous.
        If Not strJoin Is Nothing Then
            For Each field_join As String In strJoin
                strSQL &= " " & field_join
            Next
        End If

        If gudTimeEntryClockFormatId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".TimeEntryClockFormatId = '" & gudTimeEntryClockFormatId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        ' There is no status exclusion here, so every matching row is returned, sorted by Name in
        ' ascending order.
        strSQL += IIf(strCondition = "", "", " where") + strCondition
        strSQL &= " ORDER BY " & TableName & ".Name "

        dtMyDataTable = GetDataSet(strSQL).Tables(0)

        Return dtMyDataTable
    End Function

    ''' <summary>
    ''' Runs the same filters and ordering as GetTimeEntryClockFormatDataTable over all columns and
    ''' returns the inherited Search result.
    ''' </summary>
    Public Function GetTimeEntryClockFormats(Optional ByVal gudTimeEntryClockFormatId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
        Dim TableName As String = Me.objBaseRecordObject.GetTableName
        Dim strCondition As String = ""

        If gudTimeEntryClockFormatId.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".TimeEntryClockFormatId = '" & gudTimeEntryClockFormatId.Replace("'", "''") & "'"
        End If


        If strName.Length > 0 Then
            strCondition &= IIf(strCondition = "", "", " and ") & " " & TableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If


        strSQL &= IIf(strCondition = "", "", " where") + strCondition
        strSQL &= " ORDER BY " & TableName & ".Name "

        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Deletes by the key column from GetPrimaryFieldName, which TimeEntryClockFormat sets to
    ''' TimeEntryClockFormatId. Quotes in strId are doubled, an id that matches nothing deletes no
    ''' row, and the Boolean comes from the inherited ExecuteSQL.
    ''' </summary>
    Public Function DeleteTimeEntryClockFormat(ByVal strId As String) As Boolean
        Dim strSQL As String

        strSQL = " Delete from " & Me.objBaseRecordObject.GetTableName & " where " & Me.objBaseRecordObject.GetPrimaryFieldName & " = '" & strId.Replace("'", "''") & "'"
        Return Me.ExecuteSQL(strSQL)
    End Function

End Class
