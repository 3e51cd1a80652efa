Option Strict Off

''' <summary>
''' Builds filtered SELECT statements over the invoice setup table and runs them through the
''' BaseTable helpers. Both query methods take the same optional filters and turn each non-default
''' one into a condition joined with " and ". Unless told not to, they also exclude one fixed
''' status, and they sort by creation date, newest first. GetInvoiceSetupDataTable can also pick
''' columns and append join clauses, and it returns a DataTable from BaseTable.GetDataSet.
''' GetInvoiceSetups always selects every column and returns whatever Search gives back as an
''' ArrayList. Text values pass through SqlText before being placed inside quotes.
''' </summary>
Public Class InvoiceSetups
    Inherits BaseTable

    Public Sub New()
        ' Hands a new InvoiceSetup to the BaseTable constructor; the query methods read the table
        ' name from objBaseRecordObject.GetTableName rather than naming the table themselves.
        MyBase.New(New InvoiceSetup)
    End Sub

#Region "Functions"
    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil; a Nothing argument throws on Replace.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        Return strValue.Replace("'", "''")
    End Function

#Region "Get"
    ''' <summary>
    ''' Each string filter must be a string, not Nothing, because its Length is read. An empty
    ''' string, a False flag or the #1/1/1900# date means that filter is skipped, so calling with no
    ''' arguments returns every row except those with the excluded status.
    ''' </summary>
    Public Function GetInvoiceSetupDataTable(Optional bWithOutDelete As Boolean = True, Optional gudInvoiceSetupId As String = "", Optional bShowProjectNameInInvoiceReport As Boolean = False, Optional bShowBillingRateInInvoiceReport As Boolean = False, Optional bShowEntryDateInInvoiceReport As Boolean = False, Optional bShowEmployeeNameInInvoiceReport As Boolean = False, Optional bShowWorkTypeInInvoiceDescription As Boolean = False, Optional bRoundOffTaxValueInInvoice As Boolean = False, Optional bInvoiceNoPrefix As Boolean = False, Optional gudInvoiceBillingTypeId As String = "", Optional strInvoiceFooter As String = "", Optional gudStatusId As String = "", Optional dtStatusChangeDate As Date = #1/1/1900#, Optional dtCreationDate As Date = #1/1/1900#, Optional gudCreatedById As String = "", Optional dtModificationDate As Date = #1/1/1900#, Optional gudModifyById As String = "", Optional gudAccountId As String = "", Optional strInvoiceBillingType As String = "", Optional strStatus As String = "", Optional strAccount As String = "", Optional strfield() As String = Nothing, Optional strJoin() As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim SQL As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        ' With no column list, every column of the base table is selected.
        If strfield Is Nothing Then
            SQL = SQL & " * FROM " & objBaseRecordObject.GetTableName
        Else

            Dim i As Integer = 0
            For Each strFieldName As String In strfield
                ' Columns are joined with commas and the last one is followed by FROM, so
                ' {"A","B"} yields " SELECT A, B FROM " plus the table name. Names are used as
                ' given, so they may carry a table prefix.
                If i = strfield.Count - 1 Then
                    SQL = SQL & strFieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    SQL = SQL & strFieldName & ", "
                End If
                i = i + 1
            Next
        End If

        ' Join clauses are appended verbatim after the FROM, each preceded by a space, so they
        ' must be complete clauses; the filters below still qualify their columns with the base
        ' table name.
        If Not strJoin Is Nothing Then
            For Each strJoinName As String In strJoin
                SQL = SQL & " " & strJoinName
            Next
        End If

        'Record Specific
        If gudInvoiceSetupId.Length > 0 Then
            ' Each condition starts with a space and gets " and " in front only once strWhere
            ' holds something; e.g. an id of abc on a table named T gives " T.InvoiceSetupId =
            ' 'abc'".
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceSetupId = '" & SqlText(gudInvoiceSetupId) & "'"
        End If
        ' Flag filters run only when the flag is True, so inside the branch the comparison is
        ' always with 1; a False flag adds no condition, and this signature cannot ask for rows
        ' where the column is 0.
        If bShowProjectNameInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowProjectNameInInvoiceReport = " & If(bShowProjectNameInInvoiceReport, "1", "0") & ""
        End If
        If bShowBillingRateInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowBillingRateInInvoiceReport = " & If(bShowBillingRateInInvoiceReport, "1", "0") & ""
        End If
        If bShowEntryDateInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowEntryDateInInvoiceReport = " & If(bShowEntryDateInInvoiceReport, "1", "0") & ""
        End If
        If bShowEmployeeNameInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowEmployeeNameInInvoiceReport = " & If(bShowEmployeeNameInInvoiceReport, "1", "0") & ""
        End If
        If bShowWorkTypeInInvoiceDescription Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ShowWorkTypeInInvoiceDescription = " & If(bShowWorkTypeInInvoiceDescription, "1", "0") & ""
        End If
        If bRoundOffTaxValueInInvoice Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".RoundOffTaxValueInInvoice = " & If(bRoundOffTaxValueInInvoice, "1", "0") & ""
        End If
        If bInvoiceNoPrefix Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceNoPrefix = " & If(bInvoiceNoPrefix, "1", "0") & ""
        End If
        If gudInvoiceBillingTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceBillingTypeId = '" & SqlText(gudInvoiceBillingTypeId) & "'"
        End If
        If strInvoiceFooter.Length > 0 Then
            ' The footer matches anywhere in the text through LIKE with % on both sides; SqlText
            ' changes only quotes, so % or _ in the input still act as LIKE wildcards.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceFooter like '%" & SqlText(strInvoiceFooter) & "%'"
        End If
        'Status
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        ' The 1900-01-01 default marks an unused date filter; any other date is compared for
        ' equality with the value from Utilities.SqlDate, wrapped in quotes.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        'History
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If

        'Child
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        'JoinWith
        If strInvoiceBillingType.Length > 0 Then
            ' Name filters use a subquery: the id must be in the set of ids whose Name contains
            ' the text, so several matching names widen the result rather than failing.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".InvoiceBillingTypeId in (Select InvoiceBillingTypeId from tblInvoiceBillingType where Name like '%" & SqlText(strInvoiceBillingType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        'Deletion
        If bWithOutDelete = True Then
            ' Unless bWithOutDelete is False, rows with this fixed StatusId are left out. This
            ' clause is added last, so with gudStatusId abc on table T the filter reads "
            ' T.StatusId = 'abc' and  T.StatusId  <> '...'".
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' strWhere already begins with a space, so " where" needs none after it; with no filters
        ' at all the WHERE keyword is omitted.
        SQL = SQL & IIf(strWhere = "", "", " where") & strWhere
        ' Newest records come first, by CreationDate.
        SQL = SQL & " ORDER BY " & strTableName & ".CreationDate " & " DESC"

        ' Only the first table of the returned DataSet is used.
        dt = BaseTable.GetDataSet(SQL).Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Uses the same filters and clause order as GetInvoiceSetupDataTable, but always selects all
    ''' columns with no joins. The built SQL goes to Search, whose result is returned as an
    ''' ArrayList. A change to one method's filter list should be mirrored in the other so both
    ''' return the same rows.
    ''' </summary>
    Public Function GetInvoiceSetups(Optional bWithOutDelete As Boolean = True, Optional gudInvoiceSetupId As String = "", Optional bShowProjectNameInInvoiceReport As Boolean = False, Optional bShowBillingRateInInvoiceReport As Boolean = False, Optional bShowEntryDateInInvoiceReport As Boolean = False, Optional bShowEmployeeNameInInvoiceReport As Boolean = False, Optional bShowWorkTypeInInvoiceDescription As Boolean = False, Optional bRoundOffTaxValueInInvoice As Boolean = False, Optional bInvoiceNoPrefix As Boolean = False, Optional gudInvoiceBillingTypeId As String = "", Optional strInvoiceFooter As String = "", Optional gudStatusId As String = "", Optional dtStatusChangeDate As Date = #1/1/1900#, Optional dtCreationDate As Date = #1/1/1900#, Optional gudCreatedById As String = "", Optional dtModificationDate As Date = #1/1/1900#, Optional gudModifyById As String = "", Optional gudAccountId As String = "", Optional strInvoiceBillingType As String = "", Optional strStatus As String = "", Optional strAccount As String = "") As ArrayList

        Dim SQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        'Record Specific
        If gudInvoiceSetupId.Length > 0 Then
            ' The separator and the condition are appended in two steps here; the resulting text
            ' is the same as the one-line form in GetInvoiceSetupDataTable.
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".InvoiceSetupId = '" & SqlText(gudInvoiceSetupId) & "'"
        End If
        If bShowProjectNameInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ShowProjectNameInInvoiceReport = " & If(bShowProjectNameInInvoiceReport, "1", "0") & ""
        End If
        If bShowBillingRateInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ShowBillingRateInInvoiceReport = " & If(bShowBillingRateInInvoiceReport, "1", "0") & ""
        End If
        If bShowEntryDateInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ShowEntryDateInInvoiceReport = " & If(bShowEntryDateInInvoiceReport, "1", "0") & ""
        End If
        If bShowEmployeeNameInInvoiceReport Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ShowEmployeeNameInInvoiceReport = " & If(bShowEmployeeNameInInvoiceReport, "1", "0") & ""
        End If
        If bShowWorkTypeInInvoiceDescription Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ShowWorkTypeInInvoiceDescription = " & If(bShowWorkTypeInInvoiceDescription, "1", "0") & ""
        End If
        If bRoundOffTaxValueInInvoice Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".RoundOffTaxValueInInvoice = " & If(bRoundOffTaxValueInInvoice, "1", "0") & ""
        End If
        If bInvoiceNoPrefix Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".InvoiceNoPrefix = " & If(bInvoiceNoPrefix, "1", "0") & ""
        End If
        If gudInvoiceBillingTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".InvoiceBillingTypeId = '" & SqlText(gudInvoiceBillingTypeId) & "'"
        End If
        If strInvoiceFooter.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".InvoiceFooter like '%" & SqlText(strInvoiceFooter) & "%'"
        End If
        'Status
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        'History
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If

        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If

        'Child
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If

        'JoinWith
        If strInvoiceBillingType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".InvoiceBillingTypeId in (Select InvoiceBillingTypeId from tblInvoiceBillingType where Name like '%" & SqlText(strInvoiceBillingType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        'Deletion
        If bWithOutDelete = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            ' Same exclusion of the fixed status id as in the DataTable method, on by default.
            strWhere = strWhere & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        SQL &= IIf(strWhere = "", "", " where") & strWhere
        SQL &= " ORDER BY " & strTableName & ".CreationDate " & " DESC"

        ' Search receives the full statement, ORDER BY included.
        Return Search(SQL)
    End Function
#End Region 'Get
#End Region 'Functions
End Class
