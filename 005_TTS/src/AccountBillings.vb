Imports System.Data.SqlClient
Imports TTSL
''' <summary>
''' Query and delete helper for account billing rows. Each method builds one SQL string from the
''' optional arguments and passes it to an inherited call: GetDataSet, Search or ExecuteSQL. The
''' table name and primary key column always come from the record object, so the queries follow
''' whatever AccountBilling reports.
''' </summary>
Public Class AccountBillings
    Inherits BaseTable

    ''' <summary>
    ''' The base class receives a fresh AccountBilling record. Every method below reads the table
    ''' name and primary field name back through objBaseRecordObject, so that record fixes which
    ''' table all these queries target.
    ''' </summary>
    Sub New()
        MyBase.New(New AccountBilling)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example
    ''' "O'Neil" becomes "O''Neil". Nothing is returned unchanged. Only quotes are altered, so % and
    ''' _ in a value still act as LIKE wildcards in the substring filters below.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        If strValue Is Nothing Then Return strValue
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns a trimmed history view of billing rows. By default it selects six fixed columns.
    ''' Callers can swap in their own column list and append join clauses. The only filters are an
    ''' exact AccountId and a partial account name, joined with AND when both are given.
    ''' strmerchant_product_ is accepted but not used in the query.
    ''' </summary>
    Function GetAccountBillingDataTableForHistory(Optional ByVal gudAccountId As String = "", Optional ByVal strmerchant_product_ As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim sSQL As String = " SELECT "
        Dim tablename As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        ' With no column list, the select covers order, product, invoice, quantity, total and
        ' creation date columns of the billing table only.
        If strfield Is Nothing Then
            sSQL &= " [order_number],[product_description],[invoice_id],quantity,total,CreationDate FROM " & objBaseRecordObject.GetTableName()
        Else
            ' Writes the columns in order, with ", " after each one except the last, which gets "
            ' FROM table" instead. For example, {"total", "quantity"} gives " SELECT total,
            ' quantity FROM table".
            Dim intCount As Integer = 0
            For Each strf As String In strfield
                If intCount = (strfield.Count - 1) Then
                    sSQL &= strf & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    sSQL &= strf & ", "
                End If
                intCount += 1
            Next
        End If

        ' Each join string is appended verbatim, with a leading space, after the FROM clause and
        ' before any where clause. Each entry must therefore be a complete join fragment such as
        ' "inner join tblX on ...". The filters below still qualify columns with the billing table
        ' name, so they stay unambiguous after a join.
        If strJoin IsNot Nothing Then
            For Each str As String In strJoin
                sSQL &= " " & str
            Next
        End If


        ' An empty string is the "no filter" value. Passing Nothing instead would fail on .Length,
        ' so callers must pass "" to skip this filter.
        If gudAccountId.Length > 0 Then
            ' The IIf prefix leaves the first condition bare and puts " and " before every later
            ' one. Every condition starts with a space, so the pieces never run together.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strAccount.Length > 0 Then
            ' Matches billing rows whose AccountId belongs to any account whose Name contains the
            ' text. For example, "Smith" matches every account with Smith anywhere in its name,
            ' possibly several accounts.
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' The keyword is added only when at least one filter was built; otherwise every row is
        ' returned. With an AccountId of "abc", the tail reads " where  tblName.AccountId =
        ' 'abc'".
        sSQL &= IIf(strWhere = "", "", " where") & strWhere
        ' Only the first table of the returned DataSet is used. The statement is a single SELECT,
        ' so that table holds its rows.
        GetAccountBillingDataTableForHistory = GetDataSet(sSQL).Tables(0)
    End Function

    ''' <summary>
    ''' General search returning a DataTable. Each argument left at its default adds no condition.
    ''' Each one set adds an AND condition on its column. Text columns match by substring with LIKE,
    ''' id-style strings match exactly in quotes, and numbers match exactly but only when greater
    ''' than zero, so zero or negative values cannot be searched for. The column list and join
    ''' arguments behave as in the history query.
    ''' </summary>
    Function GetAccountBillingDataTable(Optional ByVal gudAccountBillingId As String = "", Optional ByVal strmiddle_initial As String = "", Optional ByVal n64sid As Long = 0, Optional ByVal intcart_weight As Integer = 0, Optional ByVal strmd5 As String = "", Optional ByVal strstate As String = "", Optional ByVal strlast_name As String = "", Optional ByVal stremail As String = "", Optional ByVal strcity As String = "", Optional ByVal strstreet_addres As String = "", Optional ByVal intproduct_id As Integer = 0, Optional ByVal n64order_number As Long = 0, Optional ByVal strip_country As String = "", Optional ByVal strcountry As String = "", Optional ByVal strmerchant_order_id As String = "", Optional ByVal strproduct_description As String = "", Optional ByVal strcurrency_code As String = "", Optional ByVal strlang As String = "", Optional ByVal strdemo As String = "", Optional ByVal n64invoice_id As Long = 0, Optional ByVal strpay_method As String = "", Optional ByVal intquantity As Integer = 0, Optional ByVal strcart_tangible As String = "", Optional ByVal dctotal As Decimal = 0, Optional ByVal strphone As String = "", Optional ByVal strcredit_card_processed As String = "", Optional ByVal strzip As String = "", Optional ByVal gudmerchant_product_id As String = "", Optional ByVal strstreet_address2 As String = "", Optional ByVal strfirst_name As String = "", Optional ByVal strcard_holder_name As String = "", Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudAccountId As String = "", Optional ByVal strmerchant_product_ As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim sSQL As String = " SELECT "
        Dim tablename As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        ' Without a column list, every column of the billing table is returned.
        If strfield Is Nothing Then
            sSQL &= " * FROM " & objBaseRecordObject.GetTableName()
        Else
            ' Same comma-then-FROM assembly as the history query. The FROM text is attached to
            ' whichever field comes last.
            Dim intCount As Integer = 0
            For Each strf As String In strfield
                If intCount = (strfield.Count - 1) Then
                    sSQL &= strf & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    sSQL &= strf & ", "
                End If
                intCount += 1
            Next
        End If

        ' Joins are appended after FROM in array order, before the where clause.
        If strJoin IsNot Nothing Then
            For Each str As String In strJoin
                sSQL &= " " & str
            Next
        End If

        ' The billing key is compared exactly inside quotes, not with LIKE, so only a full value
        ' matches.
        If gudAccountBillingId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountBillingId = '" & SqlText(gudAccountBillingId) & "'"
        End If
        ' A substring match. For example, "A" matches any middle_initial containing A, and does
        ' not match a blank field.
        If strmiddle_initial.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".middle_initial like '%" & SqlText(strmiddle_initial) & "%'"
        End If
        ' Numeric filters are written unquoted. The > 0 test makes 0 mean "not filtered", so sid =
        ' 0 can never be selected.
        If n64sid > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".sid = " & n64sid & ""
        End If
        If intcart_weight > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".cart_weight = " & intcart_weight & ""
        End If
        If strmd5.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".md5 like '%" & SqlText(strmd5) & "%'"
        End If
        If strstate.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".state like '%" & SqlText(strstate) & "%'"
        End If
        If strlast_name.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".last_name like '%" & SqlText(strlast_name) & "%'"
        End If
        If stremail.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".email like '%" & SqlText(stremail) & "%'"
        End If
        If strcity.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".city like '%" & SqlText(strcity) & "%'"
        End If
        If strstreet_addres.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".street_addres like '%" & SqlText(strstreet_addres) & "%'"
        End If
        If intproduct_id > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".product_id = " & intproduct_id & ""
        End If
        ' Order and invoice numbers are Long, so values beyond the Integer range can be used here.
        If n64order_number > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".order_number = " & n64order_number & ""
        End If
        If strip_country.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".ip_country like '%" & SqlText(strip_country) & "%'"
        End If
        If strcountry.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".country like '%" & SqlText(strcountry) & "%'"
        End If
        If strmerchant_order_id.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".merchant_order_id like '%" & SqlText(strmerchant_order_id) & "%'"
        End If
        If strproduct_description.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".product_description like '%" & SqlText(strproduct_description) & "%'"
        End If
        If strcurrency_code.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".currency_code like '%" & SqlText(strcurrency_code) & "%'"
        End If
        If strlang.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".lang like '%" & SqlText(strlang) & "%'"
        End If
        If strdemo.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".demo like '%" & SqlText(strdemo) & "%'"
        End If
        If n64invoice_id > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".invoice_id = " & n64invoice_id & ""
        End If
        If strpay_method.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".pay_method like '%" & SqlText(strpay_method) & "%'"
        End If
        If intquantity > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".quantity = " & intquantity & ""
        End If
        If strcart_tangible.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".cart_tangible like '%" & SqlText(strcart_tangible) & "%'"
        End If
        ' A total is matched exactly, not by range. A zero total is treated as "no filter".
        If dctotal > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".total = " & dctotal & ""
        End If
        If strphone.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".phone like '%" & SqlText(strphone) & "%'"
        End If
        If strcredit_card_processed.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".credit_card_processed like '%" & SqlText(strcredit_card_processed) & "%'"
        End If
        If strzip.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".zip like '%" & SqlText(strzip) & "%'"
        End If
        ' Unlike the other string filters, merchant_product_id uses an exact quoted match rather
        ' than LIKE.
        If gudmerchant_product_id.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".merchant_product_id = '" & SqlText(gudmerchant_product_id) & "'"
        End If
        If strstreet_address2.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".street_address2 like '%" & SqlText(strstreet_address2) & "%'"
        End If
        If strfirst_name.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".first_name like '%" & SqlText(strfirst_name) & "%'"
        End If
        If strcard_holder_name.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".card_holder_name like '%" & SqlText(strcard_holder_name) & "%'"
        End If
        ' 1 January 1900 is the "no date" value. Any other date must match CreationDate exactly,
        ' in the text form that Utilities.SqlDate produces.
        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        ' The account filters come last and combine with the billing-field filters through the
        ' same AND chaining.
        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        ' Same account-name subquery as in the history query.
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' Shares the where assembly of the history query. With no arguments at all, the result is
        ' the whole table.
        sSQL &= IIf(strWhere = "", "", " where") & strWhere
        GetAccountBillingDataTable = GetDataSet(sSQL).Tables(0)
    End Function

    ''' <summary>
    ''' Builds the same set of filters as GetAccountBillingDataTable, with identical rules per
    ''' argument. It always selects every column with no joins and returns the inherited Search
    ''' result as an ArrayList instead of a DataTable. Any change to one filter list should be
    ''' mirrored in the other so the two searches stay consistent.
    ''' </summary>
    Function GetAccountBillings(Optional ByVal gudAccountBillingId As String = "", Optional ByVal strmiddle_initial As String = "", Optional ByVal n64sid As Long = 0, Optional ByVal intcart_weight As Integer = 0, Optional ByVal strmd5 As String = "", Optional ByVal strstate As String = "", Optional ByVal strlast_name As String = "", Optional ByVal stremail As String = "", Optional ByVal strcity As String = "", Optional ByVal strstreet_addres As String = "", Optional ByVal intproduct_id As Integer = 0, Optional ByVal n64order_number As Long = 0, Optional ByVal strip_country As String = "", Optional ByVal strcountry As String = "", Optional ByVal strmerchant_order_id As String = "", Optional ByVal strproduct_description As String = "", Optional ByVal strcurrency_code As String = "", Optional ByVal strlang As String = "", Optional ByVal strdemo As String = "", Optional ByVal n64invoice_id As Long = 0, Optional ByVal strpay_method As String = "", Optional ByVal intquantity As Integer = 0, Optional ByVal strcart_tangible As String = "", Optional ByVal dctotal As Decimal = 0, Optional ByVal strphone As String = "", Optional ByVal strcredit_card_processed As String = "", Optional ByVal strzip As String = "", Optional ByVal gudmerchant_product_id As String = "", Optional ByVal strstreet_address2 As String = "", Optional ByVal strfirst_name As String = "", Optional ByVal strcard_holder_name As String = "", Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudAccountId As String = "", Optional ByVal strmerchant_product_ As String = "", Optional ByVal strAccount As String = "") As ArrayList
        ' The FROM clause is fixed up front because this method accepts no column list or join
        ' arguments.
        Dim sSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim tablename As String = objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        ' The filter blocks keep the same order and sentinels as in GetAccountBillingDataTable, so
        ' the generated where text for equal arguments is identical.
        If gudAccountBillingId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountBillingId = '" & SqlText(gudAccountBillingId) & "'"
        End If
        If strmiddle_initial.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".middle_initial like '%" & SqlText(strmiddle_initial) & "%'"
        End If
        If n64sid > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".sid = " & n64sid & ""
        End If
        If intcart_weight > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".cart_weight = " & intcart_weight & ""
        End If
        If strmd5.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".md5 like '%" & SqlText(strmd5) & "%'"
        End If
        If strstate.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".state like '%" & SqlText(strstate) & "%'"
        End If
        If strlast_name.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".last_name like '%" & SqlText(strlast_name) & "%'"
        End If
        If stremail.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".email like '%" & SqlText(stremail) & "%'"
        End If
        If strcity.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".city like '%" & SqlText(strcity) & "%'"
        End If
        If strstreet_addres.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".street_addres like '%" & SqlText(strstreet_addres) & "%'"
        End If
        If intproduct_id > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".product_id = " & intproduct_id & ""
        End If
        If n64order_number > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".order_number = " & n64order_number & ""
        End If
        If strip_country.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".ip_country like '%" & SqlText(strip_country) & "%'"
        End If
        If strcountry.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".country like '%" & SqlText(strcountry) & "%'"
        End If
        If strmerchant_order_id.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".merchant_order_id like '%" & SqlText(strmerchant_order_id) & "%'"
        End If
        If strproduct_description.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".product_description like '%" & SqlText(strproduct_description) & "%'"
        End If
        If strcurrency_code.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".currency_code like '%" & SqlText(strcurrency_code) & "%'"
        End If
        If strlang.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".lang like '%" & SqlText(strlang) & "%'"
        End If
        If strdemo.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".demo like '%" & SqlText(strdemo) & "%'"
        End If
        If n64invoice_id > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".invoice_id = " & n64invoice_id & ""
        End If
        If strpay_method.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".pay_method like '%" & SqlText(strpay_method) & "%'"
        End If
        If intquantity > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".quantity = " & intquantity & ""
        End If
        If strcart_tangible.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".cart_tangible like '%" & SqlText(strcart_tangible) & "%'"
        End If
        If dctotal > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".total = " & dctotal & ""
        End If
        If strphone.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".phone like '%" & SqlText(strphone) & "%'"
        End If
        If strcredit_card_processed.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".credit_card_processed like '%" & SqlText(strcredit_card_processed) & "%'"
        End If
        If strzip.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".zip like '%" & SqlText(strzip) & "%'"
        End If
        If gudmerchant_product_id.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".merchant_product_id = '" & SqlText(gudmerchant_product_id) & "'"
        End If
        If strstreet_address2.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".street_address2 like '%" & SqlText(strstreet_address2) & "%'"
        End If
        If strfirst_name.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".first_name like '%" & SqlText(strfirst_name) & "%'"
        End If
        If strcard_holder_name.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".card_holder_name like '%" & SqlText(strcard_holder_name) & "%'"
        End If
        ' The same 1900 sentinel rule as above applies: only a different date adds an exact
        ' CreationDate condition.
        If dtCreationDate <> #1/1/1900# Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If

        If gudAccountId.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strAccount.Length > 0 Then
            strWhere &= IIf(strWhere = "", "", " and ") & " " & tablename & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' The where clause is appended only if at least one filter was set.
        sSQL &= IIf(strWhere = "", "", " where") & strWhere
        ' Search receives the finished statement, and its ArrayList becomes the return value.
        GetAccountBillings = Search(sSQL)
    End Function

    ''' <summary>
    ''' Deletes the row whose primary key equals the given value. Despite its name, the argument is
    ''' a String and is compared inside quotes. The Boolean from ExecuteSQL is returned unchanged.
    ''' </summary>
    Function DeleteAccountBilling(ByVal intAccountBillingId As String) As Boolean
        Dim strQuery As String
        ' The key column name comes from the record object, not a literal. For the value "42" the
        ' statement reads " Delete from table where Key = '42'".
        strQuery = " Delete from " & objBaseRecordObject.GetTableName() & " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & SqlText(intAccountBillingId) & "'"
        Return ExecuteSQL(strQuery)
    End Function

End Class
