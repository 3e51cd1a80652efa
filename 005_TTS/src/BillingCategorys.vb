''' <summary>
''' Builds SQL for the billing category table and runs it through the inherited BaseTable helpers.
''' It offers a DataTable query with an optional column list and join clauses, an ArrayList query
''' through Search, and a delete by primary key. Table and key names come from objBaseRecordObject
''' rather than literals. Both query methods build the same WHERE clause: an exact id match and a
''' substring name match, joined by "and" when both are given, sorted by Name.
''' </summary>
Public Class BillingCategorys
    Inherits BaseTable

	Public Sub New()
            MyBase.New(New BillingCategory())
	End Sub

	''' <summary>
	''' Parts are assembled as SELECT, column list, joins, WHERE, ORDER BY. Each strJoin entry must
	''' therefore be a complete join clause that can sit between FROM and WHERE.
	''' </summary>
	Public Overloads Function GetBillingCategoryDataTable(Optional ByVal gudBillingCategoryId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & Me.objBaseRecordObject.GetTableName
        Else
            Dim intCounter As Integer = 0, strFieldName As String
            For Each strFieldName In strfield
                ' The last field is found by comparing the counter with Count - 1, so it gets FROM
                ' instead of a comma. For {"Name", "BillingCategoryId"} the text becomes " SELECT
                ' Name, BillingCategoryId FROM " plus the table name.
                If intCounter = strfield.Count - 1 Then
                    strSQL += strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL += strFieldName & ", "
                End If
                intCounter += 1
            Next
        End If

        If strJoin IsNot Nothing Then
            For Each strJoinSQL As String In strJoin
                strSQL += " " & strJoinSQL
            Next
        End If

        ' Passing Nothing instead of the default empty string makes .Length throw
        ' NullReferenceException.
        If gudBillingCategoryId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".BillingCategoryId = '" & Replace(gudBillingCategoryId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            ' Single quotes are doubled so the value stays inside the literal. "O'Neil" becomes
            ' Name like '%O''Neil%', matching anywhere in the name.
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        ' strWhere always starts with a space, so " where" needs none after it.
        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTableName & ".Name "
        ' Only the first table of the returned DataSet is used.
        GetBillingCategoryDataTable = GetDataSet(strSQL).Tables(0)
    End Function

	Public Function GetBillingCategorys(Optional ByVal gudBillingCategoryId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSQL As String
        Dim strTableName As String
        Dim strWhere As String

        strSQL = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName
	    strTableName = Me.objBaseRecordObject.GetTableName
	    strWhere = ""

        If gudBillingCategoryId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".BillingCategoryId = '" & Replace(gudBillingCategoryId, "'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        strSQL += IIf(strWhere = "", "", " where") & strWhere
        strSQL += " ORDER BY " & strTableName & ".Name "

        GetBillingCategorys = Search(strSQL)
    End Function

    Public Function DeleteBillingCategory(ByVal strId As String) As Boolean
        Dim strSQL As String
        strSQL = " Delete from " & objBaseRecordObject.GetTableName & _
            " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & Replace(strId, "'", "''") & "'"
        ' The key column comes from the record object, and the Boolean result is whatever
        ' ExecuteSQL reports.
        DeleteBillingCategory = ExecuteSQL(strSQL)
    End Function
End Class
