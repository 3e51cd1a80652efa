''' <summary>
''' Builds and runs SELECT queries over an invoice table, turning many optional filter arguments
''' into an AND-joined WHERE clause. GetInvoiceDataTable and GetInvoices share the same filter
''' rules. Empty strings, zero numbers and the 1/1/1900 date mean "no filter", text is quote-escaped
''' through SqlText, and results are ordered by CreationDate. The first returns a DataTable and can
''' pick columns and add joins, while the second passes its SQL to the inherited Search and returns
''' an ArrayList. GetInvoice is a narrower lookup by employee and account on tblInvoice, and the
''' other two builders take their table name from the inherited objBaseRecordObject.
''' </summary>
Public Class Invoices
    Inherits BaseTable

    ''' <summary>
    ''' Passes a new Invoice to the BaseTable constructor; the query builders read their table name
    ''' from the inherited objBaseRecordObject rather than from a literal.
    ''' </summary>
    Sub New()
        MyBase.New(New Invoice)
    End Sub
    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each single quote, so
    ''' O'Neil becomes O''Neil; Nothing becomes an empty string, giving the literal ''.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        If strValue Is Nothing Then Return ""
        Return strValue.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Returns every column of the tblInvoice rows matching both the employee and the account
    ''' exactly; it uses the literal table name rather than GetTableName, and only the first table
    ''' of the returned DataSet.
    ''' </summary>
    Public Function GetInvoice(ByVal strEmployeeId As String, ByVal strAccountId As String) As DataTable
        Dim dt As DataTable
        Dim SQL As String = ""

        ' Both values are escaped and quoted, so an empty argument matches only rows whose column
        ' equals ''.
        SQL = "Select * from tblInvoice where EmployeeId = '" & SqlText(strEmployeeId) & "' and AccountId = '" & SqlText(strAccountId) & "'"
        dt = BaseTable.GetDataSet(SQL).Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Optional arguments act as filters only when they differ from their defaults: strings when
    ''' non-empty, intInvoiceNo and the decimals when greater than 0, dates when not 1/1/1900.
    ''' Decimal = Nothing is 0 in VB, so the amount filters start off and zero or negative amounts
    ''' cannot be filtered on. String arguments are read with .Length, so callers must pass ""
    ''' rather than Nothing.
    ''' </summary>
    Public Function GetInvoiceDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceId As String = "", Optional ByVal intInvoiceNo As Integer = 0, Optional ByVal strPONumber As String = "", Optional ByVal dtInvoiceDate As DateTime = #1/1/1900#, Optional ByVal gudClientId As String = "", Optional ByVal strDescription As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal dcSubTotal As Decimal = Nothing, Optional ByVal dcTax1 As Decimal = Nothing, Optional ByVal dcTax2 As Decimal = Nothing, Optional ByVal dcGrandTotal As Decimal = Nothing, Optional ByVal gudCurrrencyId As String = "", Optional ByVal strClient As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strCurrrency As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dt As DataTable

        Dim SQL As String = " SELECT "
        Dim strTBL As String = objBaseRecordObject.GetTableName
        Dim strWHERE As String = ""

        Dim intCount As Integer
        ' Without strfield all columns are selected. With it, names are joined by ", " and FROM
        ' follows the last one, so {"InvoiceNo", "GrandTotal"} gives " SELECT InvoiceNo,
        ' GrandTotal FROM <table>". An empty array adds neither columns nor FROM.
        If strfield Is Nothing Then
            SQL &= " * FROM " + objBaseRecordObject.GetTableName
        Else
            intCount = 0
            For Each Str As String In strfield
                ' intCount tracks the position so only the last name is followed by FROM instead
                ' of a comma.
                If intCount = strfield.Count - 1 Then
                    SQL &= Str + " FROM " + objBaseRecordObject.GetTableName
                Else
                    SQL &= Str + ", "
                End If
                intCount += 1
            Next
        End If

        ' Each join text is appended after FROM and before the WHERE clause, separated by a space,
        ' so it must be a complete clause such as INNER JOIN ... ON ....
        If strJoin IsNot Nothing Then
            For Each Str As String In strJoin
                SQL &= " " + Str
            Next
        End If

        ' Every filter below follows one pattern: add " and " only when strWHERE already holds a
        ' clause, then append a clause qualified with the table name. Exact-match strings are
        ' escaped and quoted, and the order of clauses does not change the result.
        If gudInvoiceId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".InvoiceId = '" & SqlText(gudInvoiceId) & "'"
        End If
        ' InvoiceNo is compared unquoted as a number; 0 or a negative value means no filter.
        If intInvoiceNo > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".InvoiceNo = " & intInvoiceNo & ""
        End If
        ' PONumber and Description use LIKE with % on both sides, so "12" matches both "A120" and
        ' "12B". SqlText only doubles quotes, so a % or _ in the argument still acts as a
        ' wildcard.
        If strPONumber.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".PONumber like '%" & SqlText(strPONumber) & "%'"
        End If
        ' 1/1/1900 is the "not set" marker. Any other date is formatted by Utilities.SqlDate,
        ' quoted and compared with =, so that exact date value is required.
        If dtInvoiceDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".InvoiceDate = '" & Utilities.SqlDate(dtInvoiceDate) & "'"
        End If
        If gudClientId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ClientId = '" & SqlText(gudClientId) & "'"
        End If
        If strDescription.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".Description like '%" & SqlText(strDescription) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        ' Amounts are written unquoted through Utilities.SqlNumber and compared exactly; only
        ' positive values switch the filter on.
        If dcSubTotal > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".SubTotal = " & Utilities.SqlNumber(dcSubTotal) & ""
        End If
        If dcTax1 > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".Tax1 = " & Utilities.SqlNumber(dcTax1) & ""
        End If
        If dcTax2 > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".Tax2 = " & Utilities.SqlNumber(dcTax2) & ""
        End If
        If dcGrandTotal > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".GrandTotal = " & Utilities.SqlNumber(dcGrandTotal) & ""
        End If
        If gudCurrrencyId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CurrencyId = '" & SqlText(gudCurrrencyId) & "'"
        End If
        ' Name filters match by substring through a subquery on the related table. For example,
        ' "son" collects every client whose name contains it, and the invoice's ClientId must be
        ' among those ids.
        If strClient.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ClientId in (Select ClientId from tblClient where Name like '%" & SqlText(strClient) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        If strCurrrency.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CurrencyId in (Select CurrencyId from tblCurrency where Name like '%" & SqlText(strCurrrency) & "%')"
        End If

        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this one
        ' fixed value are left out; pass False to include them.
        If bWithOutDelete Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only if some clause exists, and every clause begins with a space. For
        ' example, intInvoiceNo = 5 with the default bWithOutDelete gives " where
        ' <table>.InvoiceNo = 5 and  <table>.StatusId  <> '...'".
        SQL &= IIf(strWHERE = "", "", " where") & strWHERE
        ' Rows come back in ascending CreationDate order, since no direction is given.
        SQL &= " ORDER BY " & strTBL & ".CreationDate "
        dt = BaseTable.GetDataSet(SQL).Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Applies the same filters and defaults as GetInvoiceDataTable but always selects every column
    ''' without joins. It returns the inherited Search result for the SQL instead of a DataTable.
    ''' </summary>
    Public Function GetInvoices(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceId As String = "", Optional ByVal intInvoiceNo As Integer = 0, Optional ByVal strPONumber As String = "", Optional ByVal dtInvoiceDate As DateTime = #1/1/1900#, Optional ByVal gudClientId As String = "", Optional ByVal strDescription As String = "", Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal dcSubTotal As Decimal = Nothing, Optional ByVal dcTax1 As Decimal = Nothing, Optional ByVal dcTax2 As Decimal = Nothing, Optional ByVal dcGrandTotal As Decimal = Nothing, Optional ByVal gudCurrrencyId As String = "", Optional ByVal strClient As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strCurrrency As String = "") As ArrayList

        Dim SQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
        Dim strTBL As String = objBaseRecordObject.GetTableName
        Dim strWHERE As String = ""

        If gudInvoiceId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".InvoiceId = '" & SqlText(gudInvoiceId) & "'"
        End If
        If intInvoiceNo > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".InvoiceNo = " & intInvoiceNo & ""
        End If
        If strPONumber.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".PONumber like '%" & SqlText(strPONumber) & "%'"
        End If
        If dtInvoiceDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".InvoiceDate = '" & Utilities.SqlDate(dtInvoiceDate) & "'"
        End If
        If gudClientId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ClientId = '" & SqlText(gudClientId) & "'"
        End If
        If strDescription.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".Description like '%" & SqlText(strDescription) & "%'"
        End If
        If gudStatusId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        ' These are the same amount filters as in GetInvoiceDataTable in a different order;
        ' because the clauses are ANDed, the rows selected are the same.
        If dcSubTotal > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".SubTotal = " & Utilities.SqlNumber(dcSubTotal) & ""
        End If
        If dcGrandTotal > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".GrandTotal = " & Utilities.SqlNumber(dcGrandTotal) & ""
        End If
        If dcTax1 > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".Tax1 = " & Utilities.SqlNumber(dcTax1) & ""
        End If
        If dcTax2 > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".Tax2 = " & Utilities.SqlNumber(dcTax2) & ""
        End If
        If gudCurrrencyId.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CurrencyId = '" & SqlText(gudCurrrencyId) & "'"
        End If
        If strClient.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".ClientId in (Select ClientId from tblClient where Name like '%" & SqlText(strClient) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        If strCurrrency.Length > 0 Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".CurrencyId in (Select CurrencyId from tblCurrency where Name like '%" & SqlText(strCurrrency) & "%')"
        End If

        ' Matches the exclusion in GetInvoiceDataTable, so both methods select the same rows for
        ' the same arguments.
        If bWithOutDelete Then
            strWHERE &= IIf(strWHERE = "", "", " and ")
            strWHERE &= " " & strTBL & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        SQL &= IIf(strWHERE = "", "", " where") & strWHERE
        SQL &= " ORDER BY " & strTBL & ".CreationDate "
        ' Search comes from BaseTable; the SQL it receives already carries its WHERE and ORDER BY
        ' parts.
        Return Search(SQL)
    End Function
End Class
