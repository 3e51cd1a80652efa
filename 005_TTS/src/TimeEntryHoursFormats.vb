' Builds SQL text to read and delete rows in the table of the TimeEntryHoursFormat record, and
' runs it through the inherited BaseTable helpers. The constructor gives the base a new record
' object, and each method takes the table name (and, for delete, the key column) from that object,
' so the record type fixes the table. Both read methods apply the same filters: an empty argument
' skips its filter, single quotes are doubled, and rows are sorted by Name.
Imports TTS
Imports TTSL.BaseTypes.DB.QueryManager
Imports CALLANIX.DB.QueryManager
Namespace Global.TTS
    Public Class TimeEntryHoursFormats
        Inherits BaseTable

        Public Sub New()
            MyBase.New(New TimeEntryHoursFormat)
        End Sub
        ''' <summary>
        ''' Returns the first table of the data set from GetDataSet. With no strfield it selects
        ''' every column; with strfield = {"Id","Name"} the text becomes " SELECT Id, Name FROM
        ''' tbl". Each strJoin entry is then appended after the table name, separated by a space, so
        ''' a join must be complete SQL and must come before the where clause.
        ''' </summary>
        Public Function GetTimeEntryHoursFormatDataTable(Optional gudTimeEntryHoursFormatId As String = "", Optional ByVal strName As String = "", Optional strfield() As String = Nothing, Optional strJoin() As String = Nothing) As DataTable
            Dim strSQL As String = " SELECT "
            Dim strTableName As String = objBaseRecordObject.GetTableName
            Dim strWhere As String = ""
            If strfield Is Nothing Then

                strSQL += " * FROM " & objBaseRecordObject.GetTableName
            Else
                Dim intCounter As Integer = 0

                For Each strfieldentry As String In strfield
                    ' The last field carries the FROM clause; earlier fields get a trailing comma.
                    If intCounter = strfield.Count - 1 Then
                        strSQL += strfieldentry + " FROM " & objBaseRecordObject.GetTableName
                    Else
                        strSQL += strfieldentry + ", "
                    End If
                    intCounter += 1
                Next
            End If
            If strJoin IsNot Nothing Then

                For Each strjoinEntry As String In strJoin
                    strSQL += " " + strjoinEntry
                Next
            End If
            ' Pass "" rather than Nothing to skip this filter, because Length is read directly and
            ' Nothing would throw.
            If gudTimeEntryHoursFormatId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeEntryHoursFormatId = '" & Replace(gudTimeEntryHoursFormatId, "'", "''") & "'"
            End If
            ' Name is a substring match: "O'Brien" becomes Name like '%O''Brien%'.
            If strName.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
            End If

            ' With both filters the result is " where tbl.TimeEntryHoursFormatId = 'x' and
            ' tbl.Name like '%y%'", because the first clause takes no " and " prefix.
            strSQL += IIf(strWhere = "", "", " where") & strWhere

            strSQL += " ORDER BY " & strTableName & ".Name "
            Return GetDataSet(strSQL).Tables(0)

        End Function
        ''' <summary>
        ''' Uses the same filters and ordering as the data-table version, but always selects all
        ''' columns with no joins, and hands the rows to Search so they come back as an ArrayList.
        ''' </summary>
        Public Function GetTimeEntryHoursFormats(Optional gudTimeEntryHoursFormatId As String = "", Optional ByVal strName As String = "") As ArrayList
            Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
            Dim strTableName As String = objBaseRecordObject.GetTableName
            Dim strWhere As String = ""

            If gudTimeEntryHoursFormatId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeEntryHoursFormatId = '" & Replace(gudTimeEntryHoursFormatId, "'", "''") & "'"
            End If
            If strName.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
            End If


            strSQL += IIf(strWhere = "", "", " where") & strWhere

            strSQL += " ORDER BY " & strTableName & ".Name "
            Return Search(strSQL)
        End Function

        ''' <summary>
        ''' Deletes by the record's primary-key column and returns the Boolean that ExecuteSQL
        ''' reports.
        ''' </summary>
        Public Function DeleteTimeEntryHoursFormat(strId As String) As Boolean
            Dim str As String = " Delete from " & objBaseRecordObject.GetTableName & " where " & _
                objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(strId, "'", "''") & "'"
            Return ExecuteSQL(str)
        End Function
    End Class
End Namespace
