' Reads and deletes email notification rows by building SQL text, taking table and key names from
' the inherited objBaseRecordObject. The constructor hands the base class a new EmailNotification.
' Both query functions share the same optional filters: an exact Id and a partial Name, joined
' with and. Values have their single quotes doubled, and results are sorted by Name. One query
' function returns a DataTable with chosen columns and joins, while the other passes its SQL to
' the inherited Search.
Imports System.Data.SqlClient
'-------------------------------------------------------------------------------
Public Class EmailNotifications : Inherits BaseTable

    Public Sub New()
        MyBase.New(New EmailNotification)
    End Sub
    '-------------------------------------------------------------------------------
    Public Function GetEmailNotificationDataTable(Optional ByVal gudEmailNotificationId As String = "", _
                                                  Optional ByVal strName As String = "", _
                                                  Optional ByVal strfield As String() = Nothing, _
                                                  Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim strsql As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWHERE As String = ""

        ' With no field list, every column is selected. Otherwise the fields are joined with
        ' commas and FROM follows the last one, so fields A and B give SELECT A, B FROM the table.
        If strfield Is Nothing Then
            strsql &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim No As Integer = 0
            For Each strf As String In strfield
                If No = strfield.Count - 1 Then
                    strsql &= strf & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strsql &= strf & ", "
                End If
                No = No + 1
            Next
        End If

        ' Join fragments are appended verbatim after the table name and before any WHERE, so each
        ' must carry its own JOIN keyword and ON clause.
        If strJoin IsNot Nothing Then
            For Each strj As String In strJoin
                strsql &= " " & strj
            Next
        End If

        If gudEmailNotificationId.Length > 0 Then
            ' The prefix adds and only when a condition already exists, so either filter can be
            ' the first.
            strWHERE += IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTable & ".EmailNotificationId = '" & gudEmailNotificationId.Replace("'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ")
            ' Name matches as a substring, and a value like O'Brien is written as O''Brien inside
            ' the literal.
            strWHERE &= " " & strTable & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        ' WHERE is added only if a filter was given. With Id x and Name ab, the tail reads where
        ' table.EmailNotificationId = 'x' and table.Name like '%ab%' ORDER BY table.Name.
        strsql = strsql + IIf(strWHERE = "", "", " where") + strWHERE
        strsql &= " ORDER BY " & strTable & ".Name "
        ' Only the first table of the returned DataSet is used.
        Dim dtData As DataTable = BaseTable.GetDataSet(strsql).Tables(0)

        Return dtData
    End Function
    '-------------------------------------------------------------------------------
    Public Function GetEmailNotifications(Optional ByVal gudEmailNotificationId As String = "", _
                                        Optional ByVal strName As String = "") As ArrayList
        ' Same filters and ordering as above, but always selecting every column.
        Dim strsql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWHERE As String = ""

        If gudEmailNotificationId.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTable & ".EmailNotificationId = '" & gudEmailNotificationId.Replace("'", "''") & "'"
        End If

        If strName.Length > 0 Then
            strWHERE += IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTable & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        strsql = strsql + IIf(strWHERE = "", "", " where") + strWHERE
        strsql &= " ORDER BY " & strTable & ".Name "

        Return Search(strsql)
    End Function
    '-------------------------------------------------------------------------------
    Public Function DeleteEmailNotification(ByVal intEmailNotificationId As String) As Boolean
        Dim strsql As String
        ' Deletes by the record object's primary field name. A Nothing Id is treated as an empty
        ' string, so Replace is never called on Nothing.
        strsql = " Delete from " & objBaseRecordObject.GetTableName & _
        " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & If(intEmailNotificationId, "").Replace("'", "''") & "'"

        ' Returns the Boolean reported by the inherited ExecuteSQL.
        Return ExecuteSQL(strsql)
    End Function

End Class
