''' <summary>
''' Reads invoice expense rows from the database by building SQL text and handing it to the
''' inherited GetDataSet or Search. One query for printing joins each expense to its project,
''' expense type, two tax codes and expense so that names come back instead of ids. The two general
''' lookups share the same filter logic: each optional argument left at its default adds nothing,
''' and each one that is set adds an equality, LIKE or subquery condition, all joined by "and".
''' Every query orders by CreationDate, and by default leaves out rows whose StatusId equals one
''' fixed identifier.
''' </summary>
Public Class InvoiceExpenses
    Inherits BaseTable

    ''' <summary>
    ''' The base class is built around a new InvoiceExpense record; the methods below take the table
    ''' name from objBaseRecordObject.GetTableName.
    ''' </summary>
    Sub New()
        MyBase.New(New InvoiceExpense())
    End Sub

    ''' <summary>
    ''' Returns one display-ready row per expense on the given invoice and account, skipping rows
    ''' with the fixed StatusId held below. The result is the first table of the data set from
    ''' GetDataSet.
    ''' </summary>
    Public Function GetInvoiceExpenseDataTableForPrintVersion(strAccountId As String, strInvoiceId As String) As DataTable
        Dim dtInvoiceExpense As New DataTable
        Dim strsql As String = ""
        ' The same identifier appears as a literal in the bWithOutDelete branches of the two
        ' methods below, so changing it here alone would make this query disagree with them.
        Dim strStatusId As String = "30c0ecbb-ef4c-405f-96c1-e18f5be92439"

        ' LEFT OUTER JOINs keep an expense row even when its project, type, tax code or expense
        ' has no match; those name columns then come back null. tblTaxCode is joined twice under
        ' two names: TaxCodeId feeds the TaxCode1 column and TaxCode1Id feeds TaxCode2. Single
        ' quotes in the two ids are doubled so each value stays inside its SQL string literal.
        strsql = " SELECT dbo.tblInvoiceExpense.Description, dbo.tblInvoiceExpense.ActualAmount, dbo.tblInvoiceExpense.BillableAmount, " & _
        "dbo.tblProject.ProjectName, dbo.tblExpenseType.Name AS ExpenseType, dbo.tblTaxCode.Name AS TaxCode1, tblTaxCode_1.Name AS TaxCode2, " & _
        "dbo.tblExpense.Name as ExpenseName " & _
        "FROM dbo.tblInvoiceExpense LEFT OUTER JOIN dbo.tblProject ON dbo.tblInvoiceExpense.ProjectId = dbo.tblProject.ProjectId LEFT" & _
        " OUTER JOIN dbo.tblExpenseType ON dbo.tblInvoiceExpense.ExpenseTypeId = dbo.tblExpenseType.ExpenseTypeId LEFT" & _
        " OUTER JOIN dbo.tblTaxCode ON dbo.tblInvoiceExpense.TaxCodeId = dbo.tblTaxCode.TaxCodeId LEFT" & _
        " OUTER JOIN dbo.tblTaxCode AS tblTaxCode_1 ON dbo.tblInvoiceExpense.TaxCode1Id = tblTaxCode_1.TaxCodeId LEFT" & _
        " OUTER JOIN dbo.tblExpense ON dbo.tblInvoiceExpense.ExpenseId = dbo.tblExpense.ExpenseId" & _
        " WHERE (dbo.tblInvoiceExpense.InvoiceId = '" & Replace(strInvoiceId, "'", "''") & "') and (dbo.tblInvoiceExpense.StatusId <> '" & strStatusId & "') and " & _
        "dbo.tblInvoiceExpense.AccountId='" & Replace(strAccountId, "'", "''") & "'"
        ' Sorts by CreationDate in ascending order, the SQL default, so printed rows follow the
        ' order in which they were created.
        strsql += " ORDER BY dbo.tblInvoiceExpense.CreationDate "
        ' Only Tables(0) is used, so the query must put its rows in the first result set.
        dtInvoiceExpense = GetDataSet(strsql).Tables(0)
        Return dtInvoiceExpense
    End Function

    ''' <summary>
    ''' Builds a SELECT with optional column list and join clauses, then a WHERE from whichever
    ''' filters are set, and returns the first table. The defaults mean "no filter": an empty
    ''' string, a zero amount, or the date 1/1/1900. Only bWithOutDelete defaults to True, so the
    ''' fixed-StatusId exclusion is on unless the caller turns it off.
    ''' </summary>
    Function GetInvoiceExpenseDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceExpenseId As String = "", Optional ByVal gudInvoiceId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudAccountExpenseId As String = "", Optional ByVal gudExpenseTypeId As String = "", Optional ByVal strDescription As String = "", Optional ByVal dcActualAmount As Decimal = 0D, Optional ByVal gudTaxCodeId As String = "", Optional ByVal gudTaxCode1Id As String = "", Optional ByVal dcBillableAmount As Decimal = 0D, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strInvoice As String = "", Optional ByVal strProject As String = "", Optional ByVal strAccountExpense As String = "", Optional ByVal strExpenseType As String = "", Optional ByVal strTaxCode As String = "", Optional ByVal strTaxCode1 As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim dtInvoiceExpense As DataTable
        Dim strsql As String = " SELECT "
        ' Every condition is prefixed with this table name, so a column name that also exists in a
        ' joined table does not become ambiguous.
        Dim tbasename As String = objBaseRecordObject.GetTableName
        Dim str As String = ""
        ' With no column list the query selects every column. Otherwise the names are joined with
        ' commas and FROM goes after the last one. For example, {"A", "B"} gives " SELECT A, B
        ' FROM <table>".
        If strfield Is Nothing Then
            strsql = strsql & " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim counter As Integer = 0
            For Each s As String In strfield
                If counter = strfield.Count - 1 Then
                    strsql = strsql & s & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strsql = strsql & s & ", "
                End If
                counter += 1
            Next
        End If

        ' Each join string is appended as given, with a leading space, between FROM and WHERE. It
        ' must therefore be a complete clause such as "LEFT JOIN x ON ...".
        If Not strJoin Is Nothing Then
            For Each s As String In strJoin
                strsql = strsql & " " & s
            Next
        End If
        ' Each set filter adds " and " only if str already holds a condition, so the first
        ' condition has no leading "and". For example, with only gudInvoiceId "a" and gudAccountId
        ' "b" set, str becomes " <table>.InvoiceId = 'a' and  <table>.AccountId = 'b'", followed
        ' by the StatusId exclusion.
        If gudInvoiceExpenseId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".InvoiceExpenseId = '" & Replace(gudInvoiceExpenseId, "'", "''") & "'"
        End If
        If gudInvoiceId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".InvoiceId = '" & Replace(gudInvoiceId, "'", "''") & "'"
        End If
        If gudProjectId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If
        If gudAccountExpenseId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If
        If gudExpenseTypeId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ExpenseTypeId = '" & Replace(gudExpenseTypeId, "'", "''") & "'"
        End If
        ' The description is wrapped in % on both sides, so it matches any row whose Description
        ' contains the text. A % or _ typed by the caller still acts as a LIKE wildcard.
        If strDescription.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If
        ' Only amounts above zero filter, so a caller cannot search for an ActualAmount of zero or
        ' below. The value is written through Utilities.SqlNumber without quotes.
        If dcActualAmount > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ActualAmount = " & Utilities.SqlNumber(dcActualAmount) & ""
        End If
        If gudTaxCodeId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCodeId = '" & Replace(gudTaxCodeId, "'", "''") & "'"
        End If
        If gudTaxCode1Id.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCode1Id = '" & Replace(gudTaxCode1Id, "'", "''") & "'"
        End If
        If dcBillableAmount > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".BillableAmount = " & Utilities.SqlNumber(dcBillableAmount) & ""
        End If
        If gudStatusId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        ' The date 1/1/1900 is the "not given" marker, so that exact date can never be searched
        ' for. Any other date is compared with "=" against the stored column, in the text form
        ' produced by Utilities.SqlDate.
        If dtStatusChangeDate <> #1/1/1900# Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        ' The name filters from here down match related rows by partial name through an IN
        ' subquery. One name can match several related rows, so the expenses of all of them are
        ' returned.
        If strInvoice.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".InvoiceId in (Select InvoiceId from tblInvoice where Name like '%" & Replace(strInvoice, "'", "''") & "%')"
        End If
        If strProject.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & Replace(strProject, "'", "''") & "%')"
        End If
        If strAccountExpense.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" & Replace(strAccountExpense, "'", "''") & "%')"
        End If
        If strExpenseType.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ExpenseTypeId in (Select ExpenseTypeId from tblExpenseType where Name like '%" & Replace(strExpenseType, "'", "''") & "%')"
        End If
        If strTaxCode.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCodeId in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCode, "'", "''") & "%')"
        End If
        If strTaxCode1.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCode1Id in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCode1, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' This exclusion is added after all the other filters, so it is always the last condition
        ' in the WHERE clause.
        If bWithOutDelete = True Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' If no condition was built, no WHERE is added, and every row of the table comes back.
        strsql += IIf(str = "", "", " where") + str
        strsql += " ORDER BY " + tbasename + ".CreationDate "
        ' The data set's first table is returned as it is. An empty match gives a table with no
        ' rows.
        dtInvoiceExpense = GetDataSet(strsql).Tables(0)

        Return dtInvoiceExpense
    End Function

    ''' <summary>
    ''' Applies the same filters as GetInvoiceExpenseDataTable, with the same defaults and order,
    ''' but always selects every column with no joins. It returns whatever the inherited Search
    ''' gives for that SQL. A new filter has to be added to both methods to keep them in step.
    ''' </summary>
    Function GetInvoiceExpenses(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudInvoiceExpenseId As String = "", Optional ByVal gudInvoiceId As String = "", Optional ByVal gudProjectId As String = "", Optional ByVal gudAccountExpenseId As String = "", Optional ByVal gudExpenseTypeId As String = "", Optional ByVal strDescription As String = "", Optional ByVal dcActualAmount As Decimal = 0D, Optional ByVal gudTaxCodeId As String = "", Optional ByVal gudTaxCode1Id As String = "", Optional ByVal dcBillableAmount As Decimal = 0D, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strInvoice As String = "", Optional ByVal strProject As String = "", Optional ByVal strAccountExpense As String = "", Optional ByVal strExpenseType As String = "", Optional ByVal strTaxCode As String = "", Optional ByVal strTaxCode1 As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        ' The query is fixed to "SELECT *" from the base table, so there is no way to pass columns
        ' or joins here.
        Dim strsql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim tbasename As String = objBaseRecordObject.GetTableName
        Dim str As String = ""
        If gudInvoiceExpenseId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".InvoiceExpenseId = '" & Replace(gudInvoiceExpenseId, "'", "''") & "'"
        End If
        If gudInvoiceId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".InvoiceId = '" & Replace(gudInvoiceId, "'", "''") & "'"
        End If
        If gudProjectId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ProjectId = '" & Replace(gudProjectId, "'", "''") & "'"
        End If
        If gudAccountExpenseId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If
        If gudExpenseTypeId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ExpenseTypeId = '" & Replace(gudExpenseTypeId, "'", "''") & "'"
        End If
        If strDescription.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If
        If dcActualAmount > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ActualAmount = " & Utilities.SqlNumber(dcActualAmount) & ""
        End If
        If gudTaxCodeId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCodeId = '" & Replace(gudTaxCodeId, "'", "''") & "'"
        End If
        If gudTaxCode1Id.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCode1Id = '" & Replace(gudTaxCode1Id, "'", "''") & "'"
        End If
        If dcBillableAmount > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".BillableAmount = " & Utilities.SqlNumber(dcBillableAmount) & ""
        End If
        If gudStatusId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strInvoice.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".InvoiceId in (Select InvoiceId from tblInvoice where Name like '%" & Replace(strInvoice, "'", "''") & "%')"
        End If
        If strProject.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & Replace(strProject, "'", "''") & "%')"
        End If
        If strAccountExpense.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" & Replace(strAccountExpense, "'", "''") & "%')"
        End If
        If strExpenseType.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".ExpenseTypeId in (Select ExpenseTypeId from tblExpenseType where Name like '%" & Replace(strExpenseType, "'", "''") & "%')"
        End If
        If strTaxCode.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCodeId in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCode, "'", "''") & "%')"
        End If
        If strTaxCode1.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".TaxCode1Id in (Select TaxCodeId from tblTaxCode where Name like '%" & Replace(strTaxCode1, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        ' The StatusId literal must match the one in the two methods above, or the three queries
        ' will disagree about which rows are hidden.
        If bWithOutDelete = True Then
            str += IIf(str = "", "", " and ") + " " + tbasename + ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strsql += IIf(str = "", "", " where") + str
        strsql += " ORDER BY " + tbasename + ".CreationDate "
        ' The finished SQL, sorted by CreationDate like the other queries, is handed to Search,
        ' and its ArrayList is returned unchanged.
        Return Search(strsql)
    End Function

End Class
