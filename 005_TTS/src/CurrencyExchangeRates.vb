Imports System.Data.SqlClient
Imports TTSL.BaseUtilities.DataTypeUtilities
Imports System.Linq

''' <summary>
''' Reads currency exchange rate rows by building SQL text from optional filters, and checks row IDs
''' per account. A parameter left at its default (empty string, 0, or #1/1/1900#) adds no condition,
''' so that value can never be searched for.
''' </summary>
Public Class CurrencyExchangeRates
    Inherits BaseTable


    ''' <summary>
    ''' BaseTable is given a new CurrencyExchangeRate. Every query below takes its table name from
    ''' objBaseRecordObject.GetTableName.
    ''' </summary>
    Public Sub New()
       MyBase.new(New CurrencyExchangeRate)
    End Sub
    ''' <summary>
    ''' Returns the first table of the result set. strfield limits the selected columns and strJoin
    ''' adds join clauses, so callers can pull related columns into one DataTable.
    ''' GetCurrencyExchangeRates repeats the same filters, so a filter change must be made in both
    ''' methods.
    ''' </summary>
    Public Function GetCurrencyExchangeRateDataTable(Optional ByVal bWithOutDelete As Boolean = True _
                                    , Optional ByVal gudCurrencyExchangeRateId As String = "" _
                                   , Optional ByVal intID As Integer = 0 _
                                   , Optional ByVal gudCurrencyId As String = "" _
                                   , Optional ByVal dcExchangeRate As Decimal = 0D _
                                   , Optional ByVal dtStartDate As Date = #1/1/1900# _
                                   , Optional ByVal dtEndDate As Date = #1/1/1900# _
                                   , Optional ByVal gudBaseCurrencyId As String = "" _
                                   , Optional ByVal gudStatusId As String = "" _
                                   , Optional ByVal dtStatusChangeDate As Date = #1/1/1900# _
                                   , Optional ByVal dtCreationDate As Date = #1/1/1900# _
                                   , Optional ByVal gudCreatedById As String = "" _
                                   , Optional ByVal dtModificationDate As Date = #1/1/1900# _
                                   , Optional ByVal gudModifyById As String = "" _
                                   , Optional ByVal gudAccountId As String = "" _
                                   , Optional ByVal strCurrency As String = "" _
                                   , Optional ByVal strBaseCurrency As String = "" _
                                   , Optional ByVal strStatus As String = "" _
                                   , Optional ByVal strAccount As String = "" _
                                    , Optional ByVal strfield() As String = Nothing _
                                   , Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dt As DataTable

        ' The SELECT text is built in three parts: column list with FROM, then joins, then WHERE.
        ' Filters are added to strWhere separately so they always land after any joins.
        Dim strSQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no column list, every column of the base table is selected.
        If strfield Is Nothing Then
            strSQL += " * FROM " + objBaseRecordObject.GetTableName

        Else
            ' intCount marks the position in strfield, so only the last column gets " FROM table"
            ' after it. For example, {"A","B"} gives " SELECT A, B FROM T". strfield must hold at
            ' least one entry, since FROM is added only with the last one.
            Dim intCount As Integer = 0
            For Each str As String In strfield
                If intCount = strfield.Count - 1 Then
                    strSQL += str + " FROM " + objBaseRecordObject.GetTableName
                Else
                    strSQL += str + ", "

                End If

                intCount += 1

            Next
        End If
        ' Each join is added after FROM with a leading space and is used exactly as given. The
        ' filter columns below are prefixed with the base table name, so joined tables with the
        ' same column names do not make them ambiguous.
        If strJoin IsNot Nothing Then
            For Each str As String In strJoin
                strSQL += " " + str
            Next
        End If

        ' Every filter uses the same pattern. The first condition starts with a space, and later
        ' ones add " and ", so conditions are ANDed in parameter order. With intID=5 and
        ' gudCurrencyId="X", strWhere becomes " T.ID = 5 and  T.CurrencyId = 'X'". Single quotes
        ' in string values are doubled so they stay inside the SQL literal.
        If gudCurrencyExchangeRateId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CurrencyExchangeRateId = '" + gudCurrencyExchangeRateId.Replace("'", "''") + "'"
        End If
        ' Only positive IDs filter, so 0 or a negative value means "any ID".
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ID = " + intID.ToString + ""
        End If
        If gudCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CurrencyId = '" + gudCurrencyId.Replace("'", "''") + "'"
        End If
        ' Only a rate above zero filters, so a zero or negative rate cannot be searched for here.
        ' Utilities.SqlNumber formats the decimal for the SQL text.
        If dcExchangeRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ExchangeRate = " + Utilities.SqlNumber(dcExchangeRate) + ""
        End If
        ' Dates filter only when they differ from the #1/1/1900# default, and they are compared
        ' for equality, not as a range. Utilities.SqlDate formats the value, which is then wrapped
        ' in quotes.
        If dtStartDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".EndDate = '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        If gudBaseCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".BaseCurrencyId = '" + gudBaseCurrencyId.Replace("'", "''") + "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
        End If
        ' The name filters match rows whose key appears in a subquery on the lookup table. Each
        ' subquery does a LIKE '%text%' match on Name, so partial names match, and several lookup
        ' rows can match at once.
        If strCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CurrencyId in (Select CurrencyId from tblCurrency where Name like '%" + strCurrency.Replace("'", "''") + "%')"
        End If
        If strBaseCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".BaseCurrencyId in (Select BaseCurrencyId from tblBaseCurrency where Name like '%" + strBaseCurrency.Replace("'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
        End If
        ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this fixed
        ' GUID are left out. This condition is added after all other filters.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' " where" is added only if at least one condition exists. Otherwise the query returns
        ' every row of the table.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        ' Results are always sorted newest CreationDate first, whatever filters are used.
        strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"
        dt = GetDataSet(strSQL).Tables(0)
        Return dt

    End Function
    ''' <summary>
    ''' Uses the same filters as GetCurrencyExchangeRateDataTable but always selects every column
    ''' with no joins. Results come back as the ArrayList from BaseTable's Search rather than a
    ''' DataTable.
    ''' </summary>
    Public Function GetCurrencyExchangeRates(Optional ByVal bWithOutDelete As Boolean = True _
                                , Optional ByVal gudCurrencyExchangeRateId As String = "" _
                                   , Optional ByVal intID As Integer = 0 _
                                   , Optional ByVal gudCurrencyId As String = "" _
                                   , Optional ByVal dcExchangeRate As Decimal = 0D _
                                   , Optional ByVal dtStartDate As Date = #1/1/1900# _
                                   , Optional ByVal dtEndDate As Date = #1/1/1900# _
                                   , Optional ByVal gudBaseCurrencyId As String = "" _
                                   , Optional ByVal gudStatusId As String = "" _
                                   , Optional ByVal dtStatusChangeDate As Date = #1/1/1900# _
                                   , Optional ByVal dtCreationDate As Date = #1/1/1900# _
                                   , Optional ByVal gudCreatedById As String = "" _
                                   , Optional ByVal dtModificationDate As Date = #1/1/1900# _
                                   , Optional ByVal gudModifyById As String = "" _
                                   , Optional ByVal gudAccountId As String = "" _
                                   , Optional ByVal strCurrency As String = "" _
                                   , Optional ByVal strBaseCurrency As String = "" _
                                   , Optional ByVal strStatus As String = "" _
                                   , Optional ByVal strAccount As String = "") As ArrayList
        ' No column list or join options here, so the FROM clause is fixed from the start.
        Dim strSQL As String = " SELECT * FROM " + objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        ' These conditions match GetCurrencyExchangeRateDataTable condition for condition, in the
        ' same order and with the same defaults meaning "no filter".
        If gudCurrencyExchangeRateId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CurrencyExchangeRateId = '" + gudCurrencyExchangeRateId.Replace("'", "''") + "'"
        End If
        If intID > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ID = " + intID.ToString + ""
        End If
        If gudCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CurrencyId = '" + gudCurrencyId.Replace("'", "''") + "'"
        End If
        If dcExchangeRate > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ExchangeRate = " + Utilities.SqlNumber(dcExchangeRate) + ""
        End If
        If dtStartDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StartDate = '" & Utilities.SqlDate(dtStartDate) & "'"
        End If
        If dtEndDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".EndDate = '" & Utilities.SqlDate(dtEndDate) & "'"
        End If
        If gudBaseCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".BaseCurrencyId = '" + gudBaseCurrencyId.Replace("'", "''") + "'"
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusId = '" + gudStatusId.Replace("'", "''") + "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CreatedById = '" + gudCreatedById.Replace("'", "''") + "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".ModifyById = '" + gudModifyById.Replace("'", "''") + "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".AccountId = '" + gudAccountId.Replace("'", "''") + "'"
        End If
        If strCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".CurrencyId in (Select CurrencyId from tblCurrency where Name like '%" + strCurrency.Replace("'", "''") + "%')"
        End If
        If strBaseCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".BaseCurrencyId in (Select BaseCurrencyId from tblBaseCurrency where Name like '%" + strBaseCurrency.Replace("'", "''") + "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" + strStatus.Replace("'", "''") + "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" + strAccount.Replace("'", "''") + "%')"
        End If
        ' Like the DataTable version, the StatusId exclusion is on by default and is added last.
        If bWithOutDelete = True Then
            strWhere += IIf(strWhere = "", "", " and ") + " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' Without conditions there is no WHERE clause, and Search receives every row sorted by
        ' CreationDate descending.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere
        strSQL += " ORDER BY " & strTableName & ".CreationDate  DESC"
        Return Search(strSQL)

    End Function
    ''' <summary>
    ''' Returns True when the given account has at least one row with this ID whose StatusId is not
    ''' the fixed GUID. Unlike the search methods, this status exclusion cannot be turned off.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean

        Dim al As New ArrayList

        Dim strSQL As String

        ' nID is an Integer, so it goes into the SQL without quotes. The account ID has its quotes
        ' doubled and is compared as a string.
        strSQL = " Select * from " + objBaseRecordObject.GetTableName + " where ID = " + nID.ToString + _
          " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " + " and AccountId = '" + strAccountId.ToString.Replace("'", "''") + "'"
        al = Search(strSQL)

        ' Any number of matching rows above zero counts as present, so duplicate IDs still give
        ' True.
        If al.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns the highest ID among the account's rows whose StatusId is not the fixed GUID. If the
    ''' account's IDs are 3 and 7, the result is 7.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer

        Dim strSQL As String

        ' MAX over no rows gives NULL, and isnull turns it into 0. So the query always returns
        ' exactly one row, even for an account with no matching rows.
        strSQL = " Select isnull(MAX(ID),0) AS ID  from " + objBaseRecordObject.GetTableName + _
          " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " + " and AccountId = '" + strAccountId.ToString.Replace("'", "''") + "'"

        ' Rows(0) can be read without a count check because the aggregate query always returns one
        ' row. The value is converted to Integer, and an account with no matching rows gives 0.
        Return CType(GetDataSet(strSQL).Tables(0).Rows(0)("ID"), Integer)

    End Function

End Class
