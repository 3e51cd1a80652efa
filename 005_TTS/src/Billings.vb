''' <summary>
''' Builds and runs SQL against the billing table through BaseTable, using a new Billing record to
''' supply the table and key names. GetBillingDataTable returns the first DataTable of the result
''' and accepts an optional column list and join clauses. GetBillings returns the ArrayList from
''' Search, and DeleteBilling removes one row by key. Both queries filter on an exact BillingId and
''' a Name substring and sort by Name, so the table must have a Name column.
''' </summary>
Public Class Billings
    Inherits BaseTable

	Public Sub New()
            MyBase.New(New Billing())
	End Sub

	Public Overloads Function GetBillingDataTable(Optional ByVal gudBillingId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim intCounter As Integer = 0, strFieldName As String
            For Each strFieldName In strfield
                ' The index check places FROM after the final field instead of a comma. {"A"}
                ' gives " SELECT A FROM " plus the table name.
                If intCounter = strfield.Count - 1 Then
                    strSQL += strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL += strFieldName & ", "
                End If
                intCounter += 1
            Next
        End If

        ' Join text is added after FROM and before WHERE, so the filters below still refer to the
        ' main table by name.
        If strJoin IsNot Nothing Then
            For Each strJoinSQL As String In strJoin
                strSQL += " " & strJoinSQL
            Next
        End If

        If gudBillingId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".BillingId = '" & Replace(gudBillingId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        ' With id "x" and name "y", strWhere reads " T.BillingId = 'x' and  T.Name like '%y%'".
        ' With neither, no where keyword is added.
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTableName & ".Name "
        GetBillingDataTable = GetDataSet(strSQL).Tables(0)
    End Function

	Public Function GetBillings(Optional ByVal gudBillingId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String
        Dim strTableName As String
        Dim strWhere As String

        strSQL = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
	    strTableName = Me.objBaseRecordObject.GetTableName
	    strWhere = ""

        If gudBillingId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".BillingId = '" & Replace(gudBillingId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTableName & ".Name "

        GetBillings = Search(strSQL)
    End Function

    Public Function DeleteBilling(ByVal gudBillingId As String) As Boolean
        Dim strSQL As String
        strSQL = " Delete from " & objBaseRecordObject.GetTableName & _
            " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(gudBillingId, "'", "''") & "'"
        ' The Boolean is whatever ExecuteSQL returns for the delete statement.
        DeleteBilling = ExecuteSQL(strSQL)
    End Function
End Class
