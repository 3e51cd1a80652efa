''' <summary>
''' Queries and deletes rows that pair a FeatureId with an AccountId, using the inherited BaseTable
''' helpers and building each SQL statement as a string. The constructor gives the base class a new
''' FeatureAccount record, and the methods read the table and key names from objBaseRecordObject.
''' GetFeatureAccountDataTable and GetFeatureAccounts apply the same five optional filters. The
''' first returns a DataTable and accepts a column list and joins. The second passes a fixed SELECT
''' * to Search and returns its ArrayList. In every filter argument an empty string means that
''' filter is skipped.
''' </summary>
Public Class FeatureAccounts
        Inherits BaseTable

        Public Sub New()
            MyBase.New(New FeatureAccount())
        End Sub

        ''' <summary>
        ''' The statement is built in a fixed order: columns, then joins, then WHERE. Each strJoin
        ''' entry must therefore be a complete clause, with its JOIN and ON text, that fits between
        ''' FROM and WHERE. Filter arguments must be strings rather than Nothing, because each one
        ''' is tested with .Length.
        ''' </summary>
        Public Function GetFeatureAccountDataTable(Optional ByVal gudFeatureAccountId As String = "", Optional ByVal gudFeatureId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strFeature As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
            Dim strSql As String
            strSql = " SELECT "
            Dim strTableName As String
            strTableName = objBaseRecordObject.GetTableName
            Dim strWhere As String
            strWhere = ""
            ' With no field list every column is selected. Otherwise the names are joined with
            ' commas and FROM goes after the last one, so {"FeatureId", "AccountId"} gives "
            ' SELECT FeatureId, AccountId FROM " followed by the table name.
            If strfield Is Nothing Then
                strSql = strSql & " * FROM " & objBaseRecordObject.GetTableName
            Else
                Dim intFieldCount As Integer
                intFieldCount = 0
                Dim strFieldName As String
                For Each strFieldName In strfield
                    If intFieldCount = strfield.Count - 1 Then
                        strSql = strSql & strFieldName & " FROM " & objBaseRecordObject.GetTableName()
                    Else
                        strSql = strSql & strFieldName & ", "
                    End If
                    intFieldCount = intFieldCount + 1
                Next
            End If
            Dim strJoinName As String
            If strJoin IsNot Nothing Then
                For Each strJoinName In strJoin
                    strSql = strSql & " " & strJoinName
                Next
            End If
            ' Each filter that is set is added with " and " unless it is the first. Single quotes
            ' are doubled so the value stays inside its SQL string literal. Ids "A" and "B" give
            ' "<table>.FeatureAccountId = 'A' and <table>.FeatureId = 'B'".
            If gudFeatureAccountId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureAccountId = '" & Replace(gudFeatureAccountId, "'", "''") & "'"
            End If
            If gudFeatureId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureId = '" & Replace(gudFeatureId, "'", "''") & "'"
            End If
            If gudAccountId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
            End If
            ' Name filters match by substring. Feature names in tblFeature are searched with LIKE
            ' '%text%', and a row is kept when its FeatureId is among the matches. The account
            ' filter below works the same way through tblAccount.
            If strFeature.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureId in (Select FeatureId from tblFeature where Name like '%" & Replace(strFeature, "'", "''") & "%')"
            End If
            If strAccount.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
            End If
            ' " where" is added only when at least one filter was set, so a call with no arguments
            ' returns every row of the table or join.
            strSql += IIf(strWhere = "", "", " where") + strWhere
            Dim tblResults As DataTable
            ' Only the first table of the returned DataSet is used.
            tblResults = GetDataSet(strSql).Tables(0)
            Return tblResults
        End Function


        ''' <summary>
        ''' Applies the same filters as GetFeatureAccountDataTable to a plain SELECT * with no
        ''' joins, then passes the finished SQL to the inherited Search and returns its ArrayList
        ''' unchanged.
        ''' </summary>
        Public Function GetFeatureAccounts(Optional ByVal gudFeatureAccountId As String = "", Optional ByVal gudFeatureId As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strFeature As String = "", Optional ByVal strAccount As String = "") As ArrayList
            Dim strSql As String
            strSql = " SELECT * FROM " & objBaseRecordObject.GetTableName()
            Dim strTableName As String
            strTableName = objBaseRecordObject.GetTableName
            Dim strWhere As String
            strWhere = ""
            If gudFeatureAccountId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureAccountId = '" & Replace(gudFeatureAccountId, "'", "''") & "'"
            End If
            If gudFeatureId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureId = '" & Replace(gudFeatureId, "'", "''") & "'"
            End If
            If gudAccountId.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
            End If
            If strFeature.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".FeatureId in (Select FeatureId from tblFeature where Name like '%" & Replace(strFeature, "'", "''") & "%')"
            End If
            If strAccount.Length > 0 Then
                strWhere += IIf(strWhere = "", "", " and ") + " " + strTableName + ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
            End If

            strSql += IIf(strWhere = "", "", " where") + strWhere

            Return Search(strSql)
        End Function
        ''' <summary>
        ''' Deletes by the primary key column that objBaseRecordObject names, with the id quoted as
        ''' a string. The Boolean returned is whatever ExecuteSQL reports.
        ''' </summary>
        Public Function DeleteFeatureAccount(ByVal intFeatureAccountId As String) As Boolean
            Dim strSql As String

            strSql = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName() & " = '" & Replace(intFeatureAccountId, "'", "''") & "'"
            Return ExecuteSQL(strSql)
        End Function
    End Class
