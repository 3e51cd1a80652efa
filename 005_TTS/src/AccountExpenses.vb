Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Enum

''' <summary>
''' Query and save logic for account expense rows, built on BaseTable. The three query methods build
''' SQL text from optional filters and run it through the base class. Save writes field-level audit
''' rows before handing the record to the base Save.
''' </summary>
Public Class AccountExpenses
    Inherits BaseTable

#Region "Constructor"

    Public Sub New()
        ' Hands the base class a blank AccountExpense. Every query below reads its table name
        ' through objBaseRecordObject.GetTableName, and Save treats incoming records as
        ' AccountExpense.
        MyBase.new(New AccountExpense)
    End Sub

#End Region
    ''' <summary>
    ''' Builds a SELECT over the expense table, optionally narrowed to chosen columns and extended
    ''' with caller-supplied join text. It ANDs together one condition for each filter argument that
    ''' differs from its default and returns the rows ordered by CreationDate. String filters apply
    ''' only when non-empty and dates only when not #1/1/1900#, so a record dated exactly that day
    ''' cannot be filtered by date.
    ''' </summary>
    Public Function GetAccountExpenseDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountExpenseId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal strDescription As String = "", Optional ByVal dtExpenseDate As Date = #1/1/1900#, Optional ByVal gudReimbursementCurrencyId As String = "", Optional ByVal dcTotalReimbursement As Decimal = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strReimbursementCurrency As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        'Declare Local table object
        Dim dtSelect As DataTable
        'Declare Local Variables
        Dim strQueries As String = " SELECT "
        ' Read once and used to qualify every column in the WHERE and ORDER BY clauses, so filters
        ' keep pointing at the expense table when joined tables carry columns with the same names.
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        Dim iCounter As Integer
        Dim fieldName As String
        Dim strJoinText As String
        ' With no column list the query uses "*", which returns every column of the base table and
        ' of any joined tables.
        If strfield Is Nothing Then
            strQueries = strQueries & " * FROM " & objBaseRecordObject.GetTableName
        Else

            ' iCounter tracks the position so the last name is followed by " FROM <table>" instead
            ' of a comma; for example {"A","B"} yields " SELECT A, B FROM <table>". An empty array
            ' appends no field and no FROM clause.
            iCounter = 0
            For Each fieldName In strfield
                If iCounter = strfield.Count - 1 Then
                    strQueries = strQueries & fieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strQueries = strQueries & fieldName & ", "
                End If
                iCounter = iCounter + 1
            Next
        End If

        ' Join fragments are appended verbatim, each after one space, between the FROM clause and
        ' the WHERE clause, so each must be a complete clause such as a full JOIN ... ON ...
        ' expression.
        If Not strJoin Is Nothing Then
            For Each strJoinText In strJoin
                strQueries = strQueries & " " & strJoinText
            Next
        End If
        'Frame where clause based on parameters
        If gudAccountExpenseId.Length > 0 Then
            ' Every condition follows the same pattern. IIf adds " and " only when strWhere
            ' already holds a condition, so the first condition has no leading connector. Replace
            ' doubles single quotes so the value stays inside the quoted literal. Passing Nothing
            ' instead of "" for a string filter throws on .Length.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If
        If strDescription.Length > 0 Then
            ' Description is matched anywhere in the text: "lunch" becomes like '%lunch%'. Any %
            ' or _ in the value still acts as a wildcard.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If
        If dtExpenseDate <> #1/1/1900# Then
            ' Exact equality on ExpenseDate; the text of the date literal comes from
            ' Utilities.SqlDate.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ExpenseDate = '" & Utilities.SqlDate(dtExpenseDate) & "'"
        End If
        If gudReimbursementCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReimbursementCurrencyId = '" & Replace(gudReimbursementCurrencyId, "'", "''") & "'"
        End If
        ' Nothing for a Decimal is 0, so this condition is added only for amounts above zero; 0 or
        ' a negative amount adds no filter. The number goes into the SQL unquoted, formatted by
        ' Utilities.SqlNumber.
        If dcTotalReimbursement > Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TotalReimbursement = " & Utilities.SqlNumber(dcTotalReimbursement) & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strEmployee.Length > 0 Then
            ' Name filters use IN subqueries against lookup tables. strEmployee is matched against
            ' FirstName + ' ' + LastName, so "Ann Lee" finds first name Ann with last name Lee,
            ' while "AnnLee" does not. If the matching id filter is also given, both conditions
            ' must hold.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If
        If strReimbursementCurrency.Length > 0 Then
            ' Currency text is matched against the lookup table's Name column, not its id, using
            ' the same contains pattern.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReimbursementCurrencyId in (Select ReimbursementCurrencyId from tblReimbursementCurrency where Name like '%" & Replace(strReimbursementCurrency, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            ' Same name-to-id subquery approach, here against the account table's Name column.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        If bWithOutDelete = True Then
            ' When bWithOutDelete is True, which is the default, rows whose StatusId equals this
            ' fixed status GUID are excluded; pass False to include them. This condition is
            ' appended last, so with no other filters it is the only one in the WHERE clause.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' The " where" keyword has no trailing space because each condition begins with one. With
        ' no conditions at all, the query has no WHERE clause.
        strQueries = strQueries & IIf(strWhere = "", "", " where") & strWhere
        ' No sort direction is given, so rows come back in ascending CreationDate order.
        strQueries = strQueries & " ORDER BY " & strTableName & ".CreationDate "
        'Execute the query
        dtSelect = GetDataSet(strQueries).Tables(0)
        ' Only the first table of the data set from GetDataSet is returned.
        Return dtSelect
    End Function

    ''' <summary>
    ''' The same query builder as GetAccountExpenseDataTable, except that the single ExpenseDate
    ''' equality is replaced by an inclusive range from dtStartExpenseDate to dtEndExpenseDate.
    ''' Either bound may be left at #1/1/1900# to leave that side open. Column list, joins, the
    ''' status exclusion and ordering work as in the method above.
    ''' </summary>
    Public Function GetAccountExpenseDataTableForCSVExport(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountExpenseId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal strDescription As String = "", Optional ByVal dtStartExpenseDate As Date = #1/1/1900#, Optional ByVal dtEndExpenseDate As Date = #1/1/1900#, Optional ByVal gudReimbursementCurrencyId As String = "", Optional ByVal dcTotalReimbursement As Decimal = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strReimbursementCurrency As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        'Declare Local table object
        Dim dtSelect As DataTable
        'Declare Local Variables
        Dim strQueries As String = " SELECT "
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        Dim iCounter As Integer
        Dim fieldName As String
        Dim strJoinText As String
        If strfield Is Nothing Then
            strQueries = strQueries & " * FROM " & objBaseRecordObject.GetTableName
        Else

            iCounter = 0
            For Each fieldName In strfield
                ' Comparing against Count - 1 marks the last column, which gets the FROM clause
                ' instead of a trailing comma.
                If iCounter = strfield.Count - 1 Then
                    strQueries = strQueries & fieldName & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strQueries = strQueries & fieldName & ", "
                End If
                iCounter = iCounter + 1
            Next
        End If

        ' Join text relies on FROM having just been written by the column step above, so this must
        ' stay between that step and the WHERE clause.
        If Not strJoin Is Nothing Then
            For Each strJoinText In strJoin
                strQueries = strQueries & " " & strJoinText
            Next
        End If
        'Frame where clause based on parameters
        If gudAccountExpenseId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If
        If strDescription.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If
        If dtStartExpenseDate <> #1/1/1900# Then
            ' The lower bound uses >=, so an expense dated on the start day is included. For
            ' example, start 1 March and end 31 March give "ExpenseDate >= '<1 March>' and
            ' ExpenseDate <= '<31 March>'".
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ExpenseDate >= '" & Utilities.SqlDate(dtStartExpenseDate) & "'"
        End If
        If dtEndExpenseDate <> #1/1/1900# Then
            ' If only the end date is given, this is the only date condition and every earlier
            ' expense matches.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ExpenseDate <= '" & Utilities.SqlDate(dtEndExpenseDate) & "'"
        End If
        If gudReimbursementCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReimbursementCurrencyId = '" & Replace(gudReimbursementCurrencyId, "'", "''") & "'"
        End If
        ' The same positive-only rule applies: a zero or negative amount adds no condition.
        If dcTotalReimbursement > Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TotalReimbursement = " & Utilities.SqlNumber(dcTotalReimbursement) & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strEmployee.Length > 0 Then
            ' Employee text is matched against first and last name joined by one space, as in the
            ' method above.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If
        If strReimbursementCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReimbursementCurrencyId in (Select ReimbursementCurrencyId from tblReimbursementCurrency where Name like '%" & Replace(strReimbursementCurrency, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        If bWithOutDelete = True Then
            ' The default status exclusion is added after all other filters, so exported rows
            ' leave out that status unless the caller passes False.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strQueries = strQueries & IIf(strWhere = "", "", " where") & strWhere
        ' Export rows come out in ascending CreationDate order, the same as the plain data table
        ' query.
        strQueries = strQueries & " ORDER BY " & strTableName & ".CreationDate "
        'Execute the query
        dtSelect = GetDataSet(strQueries).Tables(0)
        Return dtSelect
    End Function

    ''' <summary>
    ''' Applies the same filters as GetAccountExpenseDataTable, but always selects every column with
    ''' no join hook. It passes the SQL to the base Search and returns its ArrayList instead of a
    ''' DataTable; what the list holds is decided by Search.
    ''' </summary>
    Public Function GetAccountExpenses(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudAccountExpenseId As String = "", Optional ByVal gudEmployeeId As String = "", Optional ByVal strDescription As String = "", Optional ByVal dtExpenseDate As Date = #1/1/1900#, Optional ByVal gudReimbursementCurrencyId As String = "", Optional ByVal dcTotalReimbursement As Decimal = Nothing, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strEmployee As String = "", Optional ByVal strReimbursementCurrency As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        'Declare Local Variables
        Dim strQueries As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        'Frame where clause based on parameters
        If gudAccountExpenseId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountExpenseId = '" & Replace(gudAccountExpenseId, "'", "''") & "'"
        End If
        If gudEmployeeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId = '" & Replace(gudEmployeeId, "'", "''") & "'"
        End If
        If strDescription.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".Description like '%" & Replace(strDescription, "'", "''") & "%'"
        End If
        If dtExpenseDate <> #1/1/1900# Then
            ' Exact ExpenseDate equality; this method has no date range, unlike the export query.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ExpenseDate = '" & Utilities.SqlDate(dtExpenseDate) & "'"
        End If
        If gudReimbursementCurrencyId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReimbursementCurrencyId = '" & Replace(gudReimbursementCurrencyId, "'", "''") & "'"
        End If
        ' Positive-only amount filter, as above: Nothing compares as 0.
        If dcTotalReimbursement > Nothing Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".TotalReimbursement = " & Utilities.SqlNumber(dcTotalReimbursement) & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId = '" & Replace(gudStatusId, "'", "''") & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".CreatedById = '" & Replace(gudCreatedById, "'", "''") & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ModifyById = '" & Replace(gudModifyById, "'", "''") & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId = '" & Replace(gudAccountId, "'", "''") & "'"
        End If
        If strEmployee.Length > 0 Then
            ' Employee names are matched through the employee table subquery, so a partial name
            ' such as "Lee" matches every employee whose full name contains it.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".EmployeeId in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & Replace(strEmployee, "'", "''") & "%')"
        End If
        If strReimbursementCurrency.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".ReimbursementCurrencyId in (Select ReimbursementCurrencyId from tblReimbursementCurrency where Name like '%" & Replace(strReimbursementCurrency, "'", "''") & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId in (Select StatusId from tblStatus where Name like '%" & Replace(strStatus, "'", "''") & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & Replace(strAccount, "'", "''") & "%')"
        End If
        If bWithOutDelete = True Then
            ' The status exclusion again defaults to on, so callers that need those rows must pass
            ' False first.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strTableName & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' Conditions are joined with " where" only when at least one exists, the same rule as in
        ' the other two query methods.
        strQueries = strQueries & IIf(strWhere = "", "", " where") & strWhere
        strQueries = strQueries & " ORDER BY " & strTableName & ".CreationDate "
        'Execute the query
        Return Search(strQueries)
    End Function
    ''' <summary>
    ''' For an existing record, Save loads the stored version, compares selected fields and saves
    ''' one AccountExpenseAudit per changed field. It then saves the expense through the base Save
    ''' with the caller's flags and returns that result. Audits are written before the expense
    ''' itself, and nothing here removes them if the later base Save fails.
    ''' </summary>
    Public Overrides Function Save(ByRef objSave As BaseRecord, Optional bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object

        'Local Declaration
        Dim objAccountExpense As New AccountExpense
        Dim objAccountExpenseOld As New AccountExpense
        ' One audit collection object is reused for every audit save, while each audit record is
        ' created fresh per changed field.
        Dim objAccountExpenseAudits As New AccountExpenseAudits
        Dim objAccountExpenseAudit As AccountExpenseAudit

        ' objSave is assigned to an AccountExpense variable, so it must be an AccountExpense; the
        ' New instance created in its declaration is replaced.
        objAccountExpense = objSave
        ' Comparison and auditing run only when the id is not the all-zero GUID text. Otherwise
        ' the record goes straight to the base Save and no audit rows are written.
        If (objAccountExpense.AccountExpenseId.ToString <> "00000000-0000-0000-0000-000000000000") Then
            ' Every comparison below is against this stored copy, fetched by id string through the
            ' base GetById.
            objAccountExpenseOld = MyBase.GetById(objAccountExpense.AccountExpenseId.ToString)

            ' Each audit records a display label for the field, the new and old values as text,
            ' the account, the modifier taken from the incoming record's ModifyById, and the local
            ' time from Now.
            If objAccountExpense.Description <> objAccountExpenseOld.Description Then

                'Description
                objAccountExpenseAudit = New AccountExpenseAudit
                objAccountExpenseAudit.AccountExpenseId = objAccountExpense.AccountExpenseId
                objAccountExpenseAudit.AccountId = objAccountExpense.AccountId
                objAccountExpenseAudit.FieldName = "Description"
                objAccountExpenseAudit.NewValue = objAccountExpense.Description
                objAccountExpenseAudit.OldValue = objAccountExpenseOld.Description
                objAccountExpenseAudit.UpdateById = objAccountExpense.ModifyById
                objAccountExpenseAudit.UpdateDate = Now
                objAccountExpenseAudits.Save(objAccountExpenseAudit, False, True)
                objAccountExpenseAudit = Nothing
            End If

            ' The comparison is on ids, but the audit stores Employee.FullName of each version, so
            ' the history shows names. Both the incoming and the stored record must supply an
            ' Employee object for these reads.
            If (objAccountExpense.EmployeeId <> objAccountExpenseOld.EmployeeId) Then

                'Employee
                objAccountExpenseAudit = New AccountExpenseAudit
                objAccountExpenseAudit.AccountExpenseId = objAccountExpense.AccountExpenseId
                objAccountExpenseAudit.AccountId = objAccountExpense.AccountId
                objAccountExpenseAudit.FieldName = "Employee"
                objAccountExpenseAudit.NewValue = objAccountExpense.Employee.FullName
                objAccountExpenseAudit.OldValue = objAccountExpenseOld.Employee.FullName
                objAccountExpenseAudit.UpdateById = objAccountExpense.ModifyById
                objAccountExpenseAudit.UpdateDate = Now
                objAccountExpenseAudits.Save(objAccountExpenseAudit, False, True)
                objAccountExpenseAudit = Nothing
            End If

            If objAccountExpense.ExpenseDate <> objAccountExpenseOld.ExpenseDate Then

                'ExpenseDate
                objAccountExpenseAudit = New AccountExpenseAudit
                objAccountExpenseAudit.AccountExpenseId = objAccountExpense.AccountExpenseId
                objAccountExpenseAudit.AccountId = objAccountExpense.AccountId
                objAccountExpenseAudit.FieldName = "Expense Date"
                ' ToShortDateString formats with the current culture, so the stored text depends
                ' on regional settings. The comparison above uses the full Date, so a change in
                ' time only records two identical date strings.
                objAccountExpenseAudit.NewValue = objAccountExpense.ExpenseDate.ToShortDateString
                objAccountExpenseAudit.OldValue = objAccountExpenseOld.ExpenseDate.ToShortDateString
                objAccountExpenseAudit.UpdateById = objAccountExpense.ModifyById
                objAccountExpenseAudit.UpdateDate = Now
                objAccountExpenseAudits.Save(objAccountExpenseAudit, False, True)
                objAccountExpenseAudit = Nothing
            End If

            ' Compared by id, but audited by ReimbursementCurrency.Name, so both records need a
            ' currency object.
            If (objAccountExpense.ReimbursementCurrencyId <> objAccountExpenseOld.ReimbursementCurrencyId) Then

                'ReimbursementCurrency
                objAccountExpenseAudit = New AccountExpenseAudit
                objAccountExpenseAudit.AccountExpenseId = objAccountExpense.AccountExpenseId
                objAccountExpenseAudit.AccountId = objAccountExpense.AccountId
                objAccountExpenseAudit.FieldName = "Reimbursement Currency"
                objAccountExpenseAudit.NewValue = objAccountExpense.ReimbursementCurrency.Name
                objAccountExpenseAudit.OldValue = objAccountExpenseOld.ReimbursementCurrency.Name
                objAccountExpenseAudit.UpdateById = objAccountExpense.ModifyById
                objAccountExpenseAudit.UpdateDate = Now
                objAccountExpenseAudits.Save(objAccountExpenseAudit, False, True)
                objAccountExpenseAudit = Nothing
            End If

            ' Nothing is 0 for a Decimal, so a change is audited only when the stored total was
            ' non-zero. Old 40 and new 50 record "40" to "50", while old 0 and new 50 record
            ' nothing.
            If objAccountExpense.TotalReimbursement <> objAccountExpenseOld.TotalReimbursement And objAccountExpenseOld.TotalReimbursement <> Nothing Then

                'TotalReimbursement
                objAccountExpenseAudit = New AccountExpenseAudit
                objAccountExpenseAudit.AccountExpenseId = objAccountExpense.AccountExpenseId
                objAccountExpenseAudit.AccountId = objAccountExpense.AccountId
                objAccountExpenseAudit.FieldName = "Total Reimbursement"
                objAccountExpenseAudit.NewValue = objAccountExpense.TotalReimbursement.ToString
                objAccountExpenseAudit.OldValue = objAccountExpenseOld.TotalReimbursement.ToString
                objAccountExpenseAudit.UpdateById = objAccountExpense.ModifyById
                objAccountExpenseAudit.UpdateDate = Now
                objAccountExpenseAudits.Save(objAccountExpenseAudit, False, True)
                objAccountExpenseAudit = Nothing
            End If

            ' Compared by StatusId and audited with Status.Name, so the history shows status names
            ' and both records must provide a Status object.
            If (objAccountExpense.StatusId <> objAccountExpenseOld.StatusId) Then

                'Status
                objAccountExpenseAudit = New AccountExpenseAudit
                objAccountExpenseAudit.AccountExpenseId = objAccountExpense.AccountExpenseId
                objAccountExpenseAudit.AccountId = objAccountExpense.AccountId
                objAccountExpenseAudit.FieldName = "Status"
                objAccountExpenseAudit.NewValue = objAccountExpense.Status.Name
                objAccountExpenseAudit.OldValue = objAccountExpenseOld.Status.Name
                objAccountExpenseAudit.UpdateById = objAccountExpense.ModifyById
                objAccountExpenseAudit.UpdateDate = Now
                objAccountExpenseAudits.Save(objAccountExpenseAudit, False, True)
                objAccountExpenseAudit = Nothing
            End If

            ' DateDiff counts whole-second boundaries from the old value to the new one, so an
            ' audit is written only when the new StatusChangeDate is later. Old 10:00:00 and new
            ' 10:00:05 give 5 and are recorded; a date moved back gives a negative count and
            ' records nothing.
            If DateDiff(DateInterval.Second, objAccountExpenseOld.StatusChangeDate, objAccountExpense.StatusChangeDate) > 0 Then

                'StatusChangeDate
                objAccountExpenseAudit = New AccountExpenseAudit
                objAccountExpenseAudit.AccountExpenseId = objAccountExpense.AccountExpenseId
                objAccountExpenseAudit.AccountId = objAccountExpense.AccountId
                objAccountExpenseAudit.FieldName = "Status Change Date"
                ' Unlike Expense Date, these values are assigned without ToShortDateString, so any
                ' conversion of the Date values is left to the NewValue and OldValue properties.
                objAccountExpenseAudit.NewValue = objAccountExpense.StatusChangeDate
                objAccountExpenseAudit.OldValue = objAccountExpenseOld.StatusChangeDate
                objAccountExpenseAudit.UpdateById = objAccountExpense.ModifyById
                objAccountExpenseAudit.UpdateDate = Now
                objAccountExpenseAudits.Save(objAccountExpenseAudit, False, True)
                objAccountExpenseAudit = Nothing
            End If
        End If

        ' The caller's two flags are passed through unchanged, and the base result replaces
        ' objAccountExpense before being returned. With bIsReturnObjectRequired False, the return
        ' value is whatever the base Save gives for that case.
        objAccountExpense = MyBase.Save(objAccountExpense, bIsReturnObjectRequired, bIsGuidPK)
        Return objAccountExpense

    End Function

End Class
