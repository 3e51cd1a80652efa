' Builds query and delete SQL for the table of the TimeEntryMode record and runs it through the
' inherited BaseTable helpers. The constructor gives the base a new TimeEntryMode, so the table
' tblTimeEntryMode and the key column TimeEntryModeId come from that record. The two read methods
' share one filter scheme: an id match and a Name substring match, each skipped when its argument
' is empty, joined with "and", and sorted by Name.
Imports TTS
Imports TTSL.BaseTypes.DB.QueryManager
Imports CALLANIX.DB.QueryManager
Namespace Global.TTS
    Public Class TimeEntryModes
        Inherits BaseTable

        Public Sub New()
            MyBase.New(New TimeEntryMode)
        End Sub
        ''' <summary>
        ''' Returns the first table of the data set. A strfield list such as {"Name"} gives " SELECT
        ''' Name FROM tblTimeEntryMode", while Nothing gives " SELECT * FROM ...". The strJoin
        ''' fragments go directly after the table name and before any where clause.
        ''' </summary>
        Public Function GetTimeEntryModeDataTable(Optional gudTimeEntryModeId As String = "", Optional ByVal strName As String = "", Optional strfield() As String = Nothing, Optional strJoin() As String = Nothing) As DataTable
            Dim strSQL As String = " SELECT "
            Dim strTableName As String = objBaseRecordObject.GetTableName
            Dim strWhere As String = ""
            If strfield Is Nothing Then

                strSQL += " * FROM " & objBaseRecordObject.GetTableName
            Else
                Dim intCounter As Integer = 0

                For Each strfieldentry As String In strfield
                    ' Count - 1 marks the final field, which gets " FROM" and the table name
                    ' instead of a comma.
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
            ' The id is compared as quoted text; "" skips the filter, and Nothing would throw on
            ' Length.
            If gudTimeEntryModeId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeEntryModeId = '" & Replace(gudTimeEntryModeId, "'", "''") & "'"
            End If
            If strName.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
            End If

            ' The where keyword is added only when at least one filter was built; each clause
            ' already begins with a space.
            strSQL += IIf(strWhere = "", "", " where") & strWhere

            strSQL += " ORDER BY " & strTableName & ".Name "
            Return GetDataSet(strSQL).Tables(0)

        End Function
        ''' <summary>
        ''' Gives the same filtering and Name ordering as GetTimeEntryModeDataTable but always
        ''' selects every column with no joins. Search turns the rows into an ArrayList.
        ''' </summary>
        Public Function GetTimeEntryModes(Optional gudTimeEntryModeId As String = "", Optional ByVal strName As String = "") As ArrayList
            Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
            Dim strTableName As String = objBaseRecordObject.GetTableName
            Dim strWhere As String = ""

            If gudTimeEntryModeId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".TimeEntryModeId = '" & Replace(gudTimeEntryModeId, "'", "''") & "'"
            End If
            If strName.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
            End If


            strSQL += IIf(strWhere = "", "", " where") & strWhere

            strSQL += " ORDER BY " & strTableName & ".Name "
            Return Search(strSQL)
        End Function

        ''' <summary>
        ''' Embedded quotes in the key are doubled, so an id of a'b is matched as 'a''b'. The result
        ''' is what ExecuteSQL returns.
        ''' </summary>
        Public Function DeleteTimeEntryMode(strId As String) As Boolean
            Dim str As String = " Delete from " & objBaseRecordObject.GetTableName & " where " & _
                objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(strId, "'", "''") & "'"
            Return ExecuteSQL(str)
        End Function
    End Class
End Namespace
