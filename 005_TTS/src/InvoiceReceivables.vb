''' <summary>
''' Builds filtered SELECT queries against the table named by the inherited objBaseRecordObject and
''' returns matching invoice receivable rows, either as a DataTable or as an ArrayList from the
''' inherited Search. Both query methods share the same filter rules. Each argument that differs
''' from its default adds one AND condition prefixed with the table name. String values pass through
''' EscapeSql, and numbers and dates pass through Utilities.SqlNumber and Utilities.SqlDate. Results
''' are ordered by CreationDate, and GetInvoiceReceivable uses GetInvoiceReceivables to fetch a
''' single record by invoice and account.
''' </summary>
Public Class InvoiceReceivables
    Inherits BaseTable
    Public Sub New()
        MyBase.New(New InvoiceReceivable)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside the quoted SQL literal it is placed in,
    ''' so O'Neil becomes O''Neil. All other characters, including LIKE wildcards, pass through
    ''' unchanged.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        Return Replace(strValue, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the first table of the inherited GetDataSet result for a query built from an
    ''' optional column list, optional join clauses and optional filters. A filter is skipped when
    ''' its argument keeps its default: an empty string, an amount not above zero, False, or the
    ''' date 1/1/1900. Those exact values therefore can never be searched for.
    ''' </summary>
    Public Function GetInvoiceReceivableDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceReceivableId As String = "", Optional ByVal gudInvoiceId As String = "", Optional ByVal dcTotalAmount As Decimal = 0, Optional ByVal dcReceiveAmount As Decimal = 0, Optional ByVal dcBalanceAmount As Decimal = 0, Optional ByVal bPaymentRecevied As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional strInvoice As String = "", Optional strStatus As String = "", Optional strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim returnValue As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no column list, every column is selected. Otherwise the items are joined with
        ' commas and FROM follows the last one, so {"A","B"} gives " SELECT A, B FROM " plus the
        ' table name. The array must hold at least one item for the FROM clause to appear.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim Count As Integer = 0
            For Each strItem In strfield
                If Count = strfield.Count - 1 Then
                    strSQL &= strItem & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL &= strItem & ", "
                End If
                Count = Count + 1
            Next
        End If
        ' Join entries are appended verbatim after FROM and before WHERE, so each must be complete
        ' join text. The table-name prefix on every filter column keeps those filters unambiguous
        ' when joined tables share column names.
        If Not strJoin Is Nothing Then
            For Each strItem In strJoin
                strSQL = strSQL & " " & strItem
            Next
        End If
        ' The first condition gets no leading " and ", and every later one does. With invoice id
        ' X, account id Y and the default bWithOutDelete, the clause reads " where T.InvoiceId =
        ' 'X' and T.AccountId = 'Y' and T.StatusId  <> '…'", where T is the table name.
        If gudInvoiceReceivableId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceReceivableId = '" & EscapeSql(gudInvoiceReceivableId) & "'"
        End If
        If gudInvoiceId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceId = '" & EscapeSql(gudInvoiceId) & "'"
        End If
        ' Amounts are matched exactly and only when greater than zero, so a zero or negative
        ' amount adds no condition.
        If dcTotalAmount > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".TotalAmount = " & Utilities.SqlNumber(dcTotalAmount) & ""
        End If
        If dcReceiveAmount > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReceiveAmount = " & Utilities.SqlNumber(dcReceiveAmount) & ""
        End If
        If dcBalanceAmount > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".BalanceAmount = " & Utilities.SqlNumber(dcBalanceAmount) & ""
        End If
        ' Only True adds a condition. False leaves PaymentRecevied unfiltered rather than
        ' selecting rows where it is 0.
        If bPaymentRecevied Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".PaymentRecevied =  1"
        End If
        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        ' Dates are compared for equality against the formatted literal, and 1/1/1900 means no
        ' filter on that column.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        ' Name filters work through subqueries on the related table's Name column using a
        ' contains-style LIKE. A % or _ supplied by the caller still acts as a wildcard, because
        ' EscapeSql changes only quotes.
        If strInvoice.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceId in (Select InvoiceId from tblInvoice where Name like '%" & EscapeSql(strInvoice) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' This is on by default and excludes rows whose StatusId equals the fixed id literal. Pass
        ' False to include those rows.
        If bWithOutDelete Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" is added only when at least one condition exists, so with bWithOutDelete False
        ' and no filters the query has no WHERE clause.
        strSQL &= IIf(strWhere = "", "", " where") & strWhere
        strSQL &= " ORDER BY " & strTableName & ".CreationDate "
        ' Only the first table of the returned set is used.
        returnValue = GetDataSet(strSQL).Tables(0)
        Return returnValue
    End Function

    ''' <summary>
    ''' Applies the same filters and defaults as GetInvoiceReceivableDataTable, but always selects
    ''' every column with no joins. It returns whatever the inherited Search produces for the
    ''' finished SQL instead of a DataTable.
    ''' </summary>
    Public Function GetInvoiceReceivables(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceReceivableId As String = "", Optional ByVal gudInvoiceId As String = "", Optional ByVal dcTotalAmount As Decimal = 0, Optional ByVal dcReceiveAmount As Decimal = 0, Optional ByVal dcBalanceAmount As Decimal = 0, Optional ByVal bPaymentRecevied As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional strInvoice As String = "", Optional strStatus As String = "", Optional strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudInvoiceReceivableId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceReceivableId = '" & EscapeSql(gudInvoiceReceivableId) & "'"
        End If
        If gudInvoiceId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceId = '" & EscapeSql(gudInvoiceId) & "'"
        End If
        If dcTotalAmount > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".TotalAmount = " & Utilities.SqlNumber(dcTotalAmount) & ""
        End If
        If dcReceiveAmount > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReceiveAmount = " & Utilities.SqlNumber(dcReceiveAmount) & ""
        End If
        If dcBalanceAmount > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".BalanceAmount = " & Utilities.SqlNumber(dcBalanceAmount) & ""
        End If
        ' Inside this branch bPaymentRecevied is True, so the inline If yields 1 and the condition
        ' matches the one built by the DataTable method.
        If bPaymentRecevied Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".PaymentRecevied = " & If(bPaymentRecevied, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If strInvoice.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceId in (Select InvoiceId from tblInvoice where Name like '%" & EscapeSql(strInvoice) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If
        ' This follows the same exclusion rule as GetInvoiceReceivableDataTable, so callers must
        ' pass False here too to see those rows.
        If bWithOutDelete Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL &= IIf(strWhere = "", "", " where") & strWhere
        strSQL &= " ORDER BY " & strTableName & ".CreationDate "
        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Looks up the receivable for one invoice and account, with bWithOutDelete set to True. An
    ''' empty string for either id drops that filter. When several rows match, the earliest by
    ''' CreationDate is returned. When none match, a new empty InvoiceReceivable is returned instead
    ''' of Nothing, so a miss cannot be detected by testing for Nothing.
    ''' </summary>
    Public Function GetInvoiceReceivable(ByVal strInvoiceId As String, ByVal strAccountId As String) As InvoiceReceivable
        Dim iRs As New InvoiceReceivable
        Dim Rs = New ArrayList
        ' The run of empty commas places strInvoiceId in the gudInvoiceId slot and strAccountId in
        ' the 14th slot, gudAccountId. Inserting or reordering parameters of GetInvoiceReceivables
        ' would silently move these values to other filters.
        Rs = GetInvoiceReceivables(True, , strInvoiceId, , , , , , , , , , , strAccountId)
        If Rs.Count > 0 Then
            ' The list item is converted to InvoiceReceivable at run time with no explicit cast,
            ' so Search must have filled the list with InvoiceReceivable objects.
            iRs = Rs.Item(0)
        End If
        Return iRs
    End Function
End Class
