''' <summary>
''' Builds filtered SQL queries against the table named by objBaseRecordObject and runs them through
''' the BaseTable helpers, returning either a DataTable or an ArrayList of records.
''' GetPriorityDataTable and GetPrioritys share the same filter rules: each optional argument left
''' at its default adds nothing, and each set one appends an AND-joined condition to a WHERE clause.
''' Both methods exclude rows with one fixed StatusId GUID unless bWithOutDelete is False, and both
''' sort newest CreationDate first. The two IDCheck overloads apply the same GUID exclusion inside
''' one account, either to test whether an ID exists or to find the highest ID in use.
''' </summary>
Public Class Prioritys
    Inherits BaseTable

    Public Sub New()

        ' The Priority instance passed to BaseTable is the record type this table class works
        ' with.
        MyBase.New(New Priority())
    End Sub
#Region "Get Methods"

    ''' <summary>
    ''' Retrieves the Properties from Database Table
    ''' </summary>
    Public Function GetPriorityDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
    Optional ByVal gudPriorityId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", _
    Optional ByVal intPriorityOrder As Integer = 0, Optional ByVal gudStatusId As String = "", _
    Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
    Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
    Optional ByVal gudModifyById As String = "", _
    Optional ByVal gudAccountId As String = "", _
    Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", _
    Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable

        Dim dtReturn As DataTable

        ' The leading space and the trailing space after SELECT let the field list or "*" be
        ' appended directly.
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no field list, every column is selected; otherwise the names are joined with ", "
        ' and FROM follows the last one, so {"ID","Name"} gives " SELECT ID, Name FROM " plus the
        ' table name.
        If strfield Is Nothing Then
            strSQL = strSQL & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim intIndexStr As Integer = 0
            For Each strString As String In strfield
                If intIndexStr = strfield.Count - 1 Then
                    strSQL = strSQL & strString & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL = strSQL & strString & ", "
                End If
                intIndexStr = intIndexStr + 1
            Next
        End If

        ' Join fragments are appended as-is, each after one space, between the FROM table and the
        ' WHERE clause, so callers must pass complete JOIN ... ON text.
        If Not strJoin Is Nothing Then
            For Each strString As String In strJoin
                strSQL = strSQL & " " & strString
            Next
        End If
        ' Each filter first adds " and " only when strWhere already holds a condition, so the
        ' first condition has no leading connector. String filters are skipped when empty, but a
        ' Nothing string throws a NullReferenceException on .Length.
        If gudPriorityId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            ' Doubling single quotes keeps a value like O'Neil inside the SQL literal as O''Neil.
            strWhere = strWhere & " " & strTableName & ".PriorityId = '" & Replace(gudPriorityId, "'", "''") & "'"
        End If

        ' Numeric filters apply only when greater than zero, so ID 0 or a negative PriorityOrder
        ' cannot be searched for.
        If intID > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            ' Name is a substring match: "hi" matches "High". Any % or _ in the input also acts as
            ' a LIKE wildcard.
            strWhere = strWhere & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If intPriorityOrder > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".PriorityOrder = " & intPriorityOrder & ""
        End If

        If gudStatusId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        ' #1/1/1900# is the "not set" sentinel for every date argument, so that exact date can
        ' never be used as a filter value. Dates are formatted by Utilities.SqlDate and compared
        ' for equality.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        ' Status and account can also be filtered by name through a subquery on tblStatus or
        ' tblAccount, matching any row whose Name contains the text.
        If strStatus.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' Because this condition comes last, the default call with no arguments still produces a
        ' WHERE clause that contains only the StatusId exclusion.
        If bWithOutDelete = True Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        ' " where" has no trailing space because every condition starts with a space. For example,
        ' strName "x" with the default flag gives " where  T.Name like '%x%' and  T.StatusId  <>
        ' '...'".
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Only the first table of the returned DataSet is used.
        dtReturn = MyBase.GetDataSet(strSQL).Tables(0)
        Return dtReturn
    End Function
    ''' <summary>
    ''' Applies the same filters as GetPriorityDataTable, but always selects * with no joins and
    ''' returns the ArrayList produced by MyBase.Search.
    ''' </summary>
    Public Function GetPrioritys(Optional ByVal bWithOutDelete As Boolean = True, _
    Optional ByVal gudPriorityId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", _
    Optional ByVal intPriorityOrder As Integer = 0, Optional ByVal gudStatusId As String = "", _
    Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
    Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, _
    Optional ByVal gudModifyById As String = "", _
    Optional ByVal gudAccountId As String = "", _
    Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList

        ' This method has no field or join options, so the query always starts as SELECT * on the
        ' single table.
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        If gudPriorityId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".PriorityId = '" & Replace(gudPriorityId, "'", "''") & "'"
        End If

        If intID > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ID = " & intID & ""
        End If

        If strName.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".Name like '%" & Replace(strName, "'", "''") & "%'"
        End If

        If intPriorityOrder > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".PriorityOrder = " & intPriorityOrder & ""
        End If

        If gudStatusId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If

        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If

        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudCreatedById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If

        If gudModifyById.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' This is the same default exclusion used by GetPriorityDataTable. Passing False includes
        ' rows with that StatusId.
        If bWithOutDelete = True Then
            strWhere = strWhere + IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If


        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        strSQL = strSQL & " ORDER BY " & strTableName & ".CreationDate  DESC"
        ' Results come back from Search in CreationDate descending order.
        Return MyBase.Search(strSQL)

    End Function

#End Region
#Region "Byname Methods"

    ''' <summary>
    ''' Returns True when at least one row in the given account has this ID and does not carry the
    ''' excluded StatusId.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim ReturnClass As New ArrayList
        ' The ID is an Integer, so it is inserted unquoted. Only the account id needs its quotes
        ' doubled.
        Dim strSQL As String = " Select * from " & objBaseRecordObject.GetTableName & " where ID = " & nID.ToString() & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & Replace(strAccountId.ToString(), "'", "''") & "'"

        ReturnClass = MyBase.Search(strSQL)

        If ReturnClass.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns the highest ID among the account's rows that are not excluded by StatusId. For
    ''' example, IDs 3 and 7 give 7.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        ' With no matching rows MAX returns NULL, and isnull turns that into 0, so an empty
        ' account yields 0 rather than DBNull.
        Dim strSQL As String = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & Replace(strAccountId.ToString(), "'", "''") & "'"

        ' The aggregate query always returns exactly one row, so Rows(0) is present and its ID
        ' column converts to Integer.
        Return CType(MyBase.GetDataSet(strSQL).Tables(0).Rows(0).Item("ID"), Integer)

    End Function
#End Region


End Class
