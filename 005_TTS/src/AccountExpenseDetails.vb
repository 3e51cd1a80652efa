Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Data access for expense detail rows. It adds change auditing to the inherited save, two lookups
''' keyed on the per-account Id number, and two filterable searches. All of these are built as SQL
''' text and run through helpers inherited from BaseTable: GetById, GetDataSet, Search and Save.
''' </summary>
Public Class AccountExpenseDetails
    Inherits BaseTable


#Region "Overrides"
    ''' <summary>
    ''' Writes one audit row for each tracked field that changed, then hands the record to the base
    ''' save. The stored copy is read first with GetById and each tracked field of the incoming
    ''' record is compared with it. Every difference saves an AccountExpenseDetailAudit holding the
    ''' old and new value. MyBase.Save runs only after all comparisons, so they always see the row
    ''' as stored before this call. Example: if Amount goes from 10 to 12 and Billable flips while
    ''' nothing else changes, exactly two audit rows are written, then the detail itself is saved.
    ''' </summary>
    Public Overrides Function Save(ByRef objSave As BaseRecord, Optional ByVal bIsReturnObjectRequired As Boolean = True, Optional ByVal bIsGuidPK As Boolean = True) As Object
        Dim objRecord As AccountExpenseDetail = New AccountExpenseDetail
        Dim objExisting As AccountExpenseDetail = New AccountExpenseDetail
        ' One audit table object is reused for every audit row this call writes.
        Dim objAudit As New AccountExpenseDetailAudits

        ' objSave must actually hold an AccountExpenseDetail; this narrowing assignment throws
        ' InvalidCastException for any other BaseRecord subtype. The two instances created above
        ' are simply replaced here and in the next branch.
        objRecord = objSave

        ' The lookup and all auditing happen only when the id text differs from the all-zero GUID
        ' text. When it equals that text, the method goes straight to the base save and writes no
        ' audit rows.
        If objRecord.AccountExpenseDetailId.ToString <> "00000000-0000-0000-0000-000000000000" Then
            ' This stored copy is the baseline for every comparison below. Its fields, including
            ' its navigation objects, are read directly, so GetById must return a populated record
            ' for this id.
            objExisting = GetById(objRecord.AccountExpenseDetailId.ToString)
            ' Each audit block fills the same context: detail id, account, the new Amount,
            ' expense, project, modifier and time. Only FieldName, NewValue and OldValue differ
            ' between blocks, so a row can be read without joining back to the detail.
            If objRecord.Amount <> objExisting.Amount Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                ' The user recorded on the audit row is the incoming record's ModifyById, so
                ' callers must set it before calling Save for the audit to name the right person.
                obj.UpdateById = objRecord.ModifyById
                ' Now is read again in every block, so rows from a single save can carry
                ' timestamps a few ticks apart.
                obj.UpdateDate = Now
                obj.FieldName = "Amount"
                obj.NewValue = objRecord.Amount
                obj.OldValue = objExisting.Amount
                ' The return value of the audit save is not used; False is passed as its second
                ' argument.
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' The flag is compared directly, so a change in either direction yields one row.
            If objRecord.Billable <> objExisting.Billable Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Billable"
                obj.NewValue = objRecord.Billable
                obj.OldValue = objExisting.Billable
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' Reference fields log display names instead of raw ids, read through the Client
            ' object on both records. Both records must have Client loaded. Example: ClientId
            ' moves from client A to client B; OldValue is A's ClientName and NewValue is B's.
            If objRecord.ClientId <> objExisting.ClientId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Client"
                obj.NewValue = objRecord.Client.ClientName
                obj.OldValue = objExisting.Client.ClientName
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' A currency change is logged by Currency.Name from each record, not by CurrencyId.
            If objRecord.CurrencyId <> objExisting.CurrencyId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Currency"
                obj.NewValue = objRecord.Currency.Name
                obj.OldValue = objExisting.Currency.Name
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' VB string comparison treats Nothing and "" as equal, so switching a description
            ' between them writes no row.
            If objRecord.Description <> objExisting.Description Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Description"
                obj.NewValue = objRecord.Description
                obj.OldValue = objExisting.Description
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' The dates are compared in full, so a change in time of day alone also produces a
            ' row.
            If objRecord.ExpenseEntryDate <> objExisting.ExpenseEntryDate Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Expense Entry Date"
                obj.NewValue = objRecord.ExpenseEntryDate
                obj.OldValue = objExisting.ExpenseEntryDate
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' A change of expense type is logged by Expense.Name from each record.
            If objRecord.ExpenseId <> objExisting.ExpenseId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Expense"
                obj.NewValue = objRecord.Expense.Name
                obj.OldValue = objExisting.Expense.Name
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' The per-account Id number is audited like any other field, under the label "ID".
            If objRecord.Id <> objExisting.Id Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "ID"
                obj.NewValue = objRecord.Id
                obj.OldValue = objExisting.Id
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' NetAmount is audited on its own; nothing in this method recomputes it from Amount or
            ' TaxAmount.
            If objRecord.NetAmount <> objExisting.NetAmount Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Net Amount"
                obj.NewValue = objRecord.NetAmount
                obj.OldValue = objExisting.NetAmount
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' A payment method change is logged by PaymentMethod.Name.
            If objRecord.PaymentMethodId <> objExisting.PaymentMethodId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Payment Method"
                obj.NewValue = objRecord.PaymentMethod.Name
                obj.OldValue = objExisting.PaymentMethod.Name
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' Project is the one reference field logged through ProjectName rather than Name.
            If objRecord.ProjectId <> objExisting.ProjectId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Project"
                obj.NewValue = objRecord.Project.ProjectName
                obj.OldValue = objExisting.Project.ProjectName
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' Quantity values are stored on the row exactly as the record holds them.
            If objRecord.Quantity <> objExisting.Quantity Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Quantity"
                obj.NewValue = objRecord.Quantity
                obj.OldValue = objExisting.Quantity
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' Reimburse is handled like Billable: any flip yields one row.
            If objRecord.Reimburse <> objExisting.Reimburse Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Reimburse"
                obj.NewValue = objRecord.Reimburse
                obj.OldValue = objExisting.Reimburse
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' Task is logged through TaskName rather than Name.
            If objRecord.TaskId <> objExisting.TaskId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Task"
                obj.NewValue = objRecord.Task.TaskName
                obj.OldValue = objExisting.Task.TaskName
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' The FieldName labels are free text and not uniform: "TaxAmount" has no space while
            ' "Net Amount" does. Code that reads the audit rows must match these exact strings.
            If objRecord.TaxAmount <> objExisting.TaxAmount Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "TaxAmount"
                obj.NewValue = objRecord.TaxAmount
                obj.OldValue = objExisting.TaxAmount
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' A tax zone change is logged by TaxZone.Name from each record.
            If objRecord.TaxZoneId <> objExisting.TaxZoneId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "TaxZone"
                obj.NewValue = objRecord.TaxZone.Name
                obj.OldValue = objExisting.TaxZone.Name
                objAudit.Save(obj, False)
                obj = Nothing
            End If
            ' A StatusId change is audited like any other field and logged by Status.Name.
            If objRecord.StatusId <> objExisting.StatusId Then
                Dim obj As New AccountExpenseDetailAudit
                obj.AccountExpenseDetailId = objRecord.AccountExpenseDetailId
                obj.AccountId = objRecord.AccountId
                obj.Amount = objRecord.Amount
                obj.ExpenseId = objRecord.ExpenseId
                obj.ProjectId = objRecord.ProjectId
                obj.UpdateById = objRecord.ModifyById
                obj.UpdateDate = Now
                obj.FieldName = "Status"
                obj.NewValue = objRecord.Status.Name
                obj.OldValue = objExisting.Status.Name
                objAudit.Save(obj, False)
                obj = Nothing
            End If
        End If

        ' Runs only after every audit row has been written. Both flags pass through unchanged, and
        ' whatever the base returns goes back to the caller.
        objRecord = MyBase.Save(objRecord, bIsReturnObjectRequired, bIsGuidPK)
        Return objRecord
    End Function
#End Region
    ''' <summary>
    ''' The base class receives an empty AccountExpenseDetail. The queries below take their table
    ''' name from objBaseRecordObject.GetTableName.
    ''' </summary>
    Public Sub New()
        MyBase.New(New AccountExpenseDetail)
    End Sub
    ''' <summary>
    ''' Returns the highest Id among the account's rows whose StatusId differs from the fixed GUID
    ''' in the query. MAX over no rows yields NULL, and isnull turns that into 0. An aggregate
    ''' without GROUP BY always returns exactly one row, so Rows(0) always exists. Example: the
    ''' account has Ids 3 and 7, so the result is 7; an account with no such rows gives 0.
    ''' </summary>
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        Dim strSQL As String
        ' The account id is escaped and placed inside quotes, like every GUID filter in this
        ' class.
        strSQL = " Select isnull(MAX(ID),0) AS ID " & _
        " from " & objBaseRecordObject.GetTableName & _
        " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
        " and AccountId = '" & EscapeSql(strAccountId.ToString) & "'"
        ' The aliased column "ID" is converted to the Integer return type on the way out.
        Return GetDataSet(strSQL).Tables(0).Rows(0)("ID")
    End Function
    ''' <summary>
    ''' Builds a filtered query and returns the raw DataTable. Unlike GetAccountExpenseDetails, it
    ''' can pick columns through strfield and add join clauses through strJoin. All supplied filters
    ''' are ANDed together. Strings apply when non-empty, dates when not #1/1/1900#, decimals and
    ''' intId when greater than zero, and booleans only when True. So no call can select rows where
    ''' Reimburse or Billable is 0, or where an amount is zero or negative.
    ''' </summary>
    Public Function GetAccountExpenseDetailDataTable(Optional ByVal bWithOutDelete As Boolean = True, _
 Optional ByVal gudAccountExpenseDetailId As String = "", Optional ByVal gudAccountExpenseId As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudProjectId As String = "", _
Optional ByVal gudTaskId As String = "", Optional ByVal gudExpenseId As String = "", Optional ByVal strDescription As String = "", Optional ByVal dtExpenseEntryDate As Date = #1/1/1900#, _
Optional ByVal bReimburse As Boolean = False, Optional ByVal gudPaymentMethodId As String = "", Optional ByVal gudCurrencyId As String = "", Optional ByVal dcAmount As Decimal = 0, _
Optional ByVal gudTaxZoneId As String = "", Optional ByVal dcTaxAmount As Decimal = 0, Optional ByVal dcNetAmount As Decimal = 0, Optional ByVal strQuantity As String = "", _
Optional ByVal bBillable As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
Optional ByVal intId As Integer = 0, Optional ByVal strAccountExpense As String = "", Optional ByVal strClient As String = "", Optional ByVal strProject As String = "", Optional ByVal strTask As String = "", Optional ByVal strExpense As String = "", Optional ByVal strPaymentMethod As String = "", Optional ByVal strCurrency As String = "", Optional ByVal strTaxZone As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield() As String = Nothing, Optional ByVal strJoin() As String = Nothing) As DataTable
        Dim strSQL As String = " SELECT "
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        ' With no column list, * returns every column of this table plus any joined tables.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            Dim nCounter As Integer = 0
            ' The FROM clause is attached after the element whose position equals Count - 1.
            ' Example: with table T and fields {"T.Amount", "c.Name"}, the text becomes "SELECT
            ' T.Amount, c.Name FROM T".
            For Each strfield1 In strfield
                If nCounter = strfield.Count - 1 Then
                    strSQL &= strfield1 & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL &= strfield1 & ", "
                End If
                nCounter += 1
            Next
        End If
        ' Join texts are appended verbatim, separated by spaces, between FROM and WHERE. Each must
        ' be a complete clause with its own ON condition.
        If strJoin IsNot Nothing Then
            For Each strjointext As String In strJoin
                strSQL &= " " & strjointext
            Next
        End If
        ' Every filter prefixes its column with the table name, so it stays unambiguous when
        ' joined tables share columns such as ClientId. " and " is added only when strWhere
        ' already holds a clause.
        If gudAccountExpenseDetailId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".AccountExpenseDetailId = '" & EscapeSql(gudAccountExpenseDetailId) & "'"
        End If
        If gudAccountExpenseId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".AccountExpenseId = '" & EscapeSql(gudAccountExpenseId) & "'"
        End If
        ' Example: ClientId "C1" plus description "taxi" builds " T.ClientId = 'C1' and
        ' T.Description like '%taxi%'", and the status exclusion is appended last.
        If gudClientId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ClientId = '" & EscapeSql(gudClientId) & "'"
        End If
        If gudProjectId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If
        If gudTaskId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".TaskId = '" & EscapeSql(gudTaskId) & "'"
        End If
        If gudExpenseId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ExpenseId = '" & EscapeSql(gudExpenseId) & "'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            ' This is a substring match. EscapeSql only doubles quotes, so a % or _ typed by a
            ' caller still acts as a LIKE wildcard.
            strWhere += " " & strTable & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If

        ' #1/1/1900# doubles as "no filter", so that date itself can never be searched for. Other
        ' dates must equal the stored value in the form Utilities.SqlDate produces.
        If dtExpenseEntryDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ExpenseEntryDate = '" & Utilities.SqlDate(dtExpenseEntryDate) & "'"
        End If
        ' Passing False adds no condition at all; it does not mean Reimburse = 0.
        If bReimburse Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".Reimburse =  1"
        End If
        If gudPaymentMethodId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".PaymentMethodId = '" & EscapeSql(gudPaymentMethodId) & "'"
        End If
        If gudCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".CurrencyId = '" & EscapeSql(gudCurrencyId) & "'"
        End If
        ' Utilities.SqlNumber supplies an unquoted literal, and the stored Amount must match it
        ' exactly.
        If dcAmount > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".Amount = " & Utilities.SqlNumber(dcAmount)
        End If
        If gudTaxZoneId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".TaxZoneId = '" & EscapeSql(gudTaxZoneId) & "'"
        End If
        If dcTaxAmount > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".TaxAmount = " & Utilities.SqlNumber(dcTaxAmount)
        End If
        If dcNetAmount > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".NetAmount = " & Utilities.SqlNumber(dcNetAmount)
        End If
        ' Quantity is matched as text with LIKE, so a search for 2 matches any stored value
        ' containing 2, such as 12.
        If strQuantity.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".Quantity like '%" & EscapeSql(strQuantity) & "%'"
        End If
        If bBillable Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".Billable =  1"
        End If
        ' If this GUID is the one bWithOutDelete excludes and that flag is left True, the two
        ' ANDed conditions contradict and no row can match.
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If


        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        ' intId is an Integer, so it is concatenated without quotes or escaping.
        If intId > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".Id = " & intId & ""
        End If

        ' Name filters use IN subqueries over the related table. Several matching names widen the
        ' result rather than fail, and a name matching nothing returns no rows.
        If strAccountExpense.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" & EscapeSql(strAccountExpense) & "%')"
        End If
        If strClient.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ClientId in (Select ClientId from tblClient where Name like '%" & EscapeSql(strClient) & "%')"
        End If
        ' tblProject is searched on its ProjectName column; the other lookups use Name.
        If strProject.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If
        If strTask.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".TaskId in (Select TaskId from tblTask where Name like '%" & EscapeSql(strTask) & "%')"
        End If
        If strExpense.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ExpenseId in (Select ExpenseId from tblExpense where Name like '%" & EscapeSql(strExpense) & "%')"
        End If
        If strPaymentMethod.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".PaymentMethodId in (Select PaymentMethodId from tblPaymentMethod where Name like '%" & EscapeSql(strPaymentMethod) & "%')"
        End If
        If strCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".CurrencyId in (Select CurrencyId from tblCurrency where Name like '%" & EscapeSql(strCurrency) & "%')"
        End If
        If strTaxZone.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".TaxZoneId in (Select TaxZoneId from tblTaxZone where Name like '%" & EscapeSql(strTaxZone) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' With the default True, rows whose StatusId equals the fixed GUID are excluded. Pass
        ' False to include them.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        ' " where" needs no trailing space because every clause starts with one. Rows come back in
        ' ascending CreationDate order. Example: with only the default flag set, the query ends
        ' "... where T.StatusId  <> '...' ORDER BY T.CreationDate".
        strSQL += IIf(strWhere = "", "", " where") & strWhere & " ORDER BY " & strTable & ".CreationDate "
        ' Only the first table of the returned DataSet is used; there is just one SELECT.
        Return GetDataSet(strSQL).Tables(0)
    End Function
    ''' <summary>
    ''' Applies the same filters with the same skip rules as GetAccountExpenseDetailDataTable, but
    ''' always selects every column of this table with no joins. The finished SQL goes to the
    ''' inherited Search, which returns an ArrayList.
    ''' </summary>
    Public Function GetAccountExpenseDetails(Optional ByVal bWithOutDelete As Boolean = True, _
Optional ByVal gudAccountExpenseDetailId As String = "", Optional ByVal gudAccountExpenseId As String = "", Optional ByVal gudClientId As String = "", Optional ByVal gudProjectId As String = "", _
Optional ByVal gudTaskId As String = "", Optional ByVal gudExpenseId As String = "", Optional ByVal strDescription As String = "", Optional ByVal dtExpenseEntryDate As Date = #1/1/1900#, _
Optional ByVal bReimburse As Boolean = False, Optional ByVal gudPaymentMethodId As String = "", Optional ByVal gudCurrencyId As String = "", Optional ByVal dcAmount As Decimal = 0, _
Optional ByVal gudTaxZoneId As String = "", Optional ByVal dcTaxAmount As Decimal = 0, Optional ByVal dcNetAmount As Decimal = 0, Optional ByVal strQuantity As String = "", _
Optional ByVal bBillable As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As Date = #1/1/1900#, Optional ByVal dtCreationDate As Date = #1/1/1900#, _
Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As Date = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", _
Optional ByVal intId As Integer = 0, Optional ByVal strAccountExpense As String = "", Optional ByVal strClient As String = "", Optional ByVal strProject As String = "", Optional ByVal strTask As String = "", Optional ByVal strExpense As String = "", Optional ByVal strPaymentMethod As String = "", Optional ByVal strCurrency As String = "", Optional ByVal strTaxZone As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        Dim strTable As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""
        If gudAccountExpenseDetailId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".AccountExpenseDetailId = '" & EscapeSql(gudAccountExpenseDetailId) & "'"
        End If
        If gudAccountExpenseId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".AccountExpenseId = '" & EscapeSql(gudAccountExpenseId) & "'"
        End If
        If gudClientId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ClientId = '" & EscapeSql(gudClientId) & "'"
        End If
        If gudProjectId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If
        If gudTaskId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".TaskId = '" & EscapeSql(gudTaskId) & "'"
        End If
        If gudExpenseId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ExpenseId = '" & EscapeSql(gudExpenseId) & "'"
        End If

        If strDescription.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".Description like '%" & EscapeSql(strDescription) & "%'"
        End If

        If dtExpenseEntryDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ExpenseEntryDate = '" & Utilities.SqlDate(dtExpenseEntryDate) & "'"
        End If
        If bReimburse Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' This line runs only when bReimburse is True, so the inline If always yields "1". The
            ' clause matches the DataTable version.
            strWhere += " " & strTable & ".Reimburse = " & If(bReimburse, "1", "0") & ""
        End If
        If gudPaymentMethodId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".PaymentMethodId = '" & EscapeSql(gudPaymentMethodId) & "'"
        End If
        If gudCurrencyId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".CurrencyId = '" & EscapeSql(gudCurrencyId) & "'"
        End If
        If dcAmount > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' The trailing empty string adds nothing; the clause equals the DataTable version's.
            strWhere += " " & strTable & ".Amount = " & Utilities.SqlNumber(dcAmount) & ""
        End If
        If gudTaxZoneId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".TaxZoneId = '" & EscapeSql(gudTaxZoneId) & "'"
        End If
        If dcTaxAmount > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".TaxAmount = " & Utilities.SqlNumber(dcTaxAmount) & ""
        End If
        If dcNetAmount > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".NetAmount = " & Utilities.SqlNumber(dcNetAmount) & ""
        End If
        If strQuantity.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".Quantity like '%" & EscapeSql(strQuantity) & "%'"
        End If
        If bBillable Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' As with Reimburse, only True reaches here, so this is always "Billable = 1".
            strWhere += " " & strTable & ".Billable = " & If(bBillable, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".StatusId = '" & EscapeSql(gudStatusId) & "'"
        End If


        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".CreatedById = '" & EscapeSql(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".ModifyById = '" & EscapeSql(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If
        If intId > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")

            strWhere += " " & strTable & ".Id = " & intId & ""
        End If

        If strAccountExpense.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AccountExpenseId in (Select AccountExpenseId from tblAccountExpense where Name like '%" & EscapeSql(strAccountExpense) & "%')"
        End If
        If strClient.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ClientId in (Select ClientId from tblClient where Name like '%" & EscapeSql(strClient) & "%')"
        End If
        If strProject.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If
        If strTask.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".TaskId in (Select TaskId from tblTask where Name like '%" & EscapeSql(strTask) & "%')"
        End If
        If strExpense.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".ExpenseId in (Select ExpenseId from tblExpense where Name like '%" & EscapeSql(strExpense) & "%')"
        End If
        If strPaymentMethod.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".PaymentMethodId in (Select PaymentMethodId from tblPaymentMethod where Name like '%" & EscapeSql(strPaymentMethod) & "%')"
        End If
        If strCurrency.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".CurrencyId in (Select CurrencyId from tblCurrency where Name like '%" & EscapeSql(strCurrency) & "%')"
        End If
        If strTaxZone.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".TaxZoneId in (Select TaxZoneId from tblTaxZone where Name like '%" & EscapeSql(strTaxZone) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId in (Select StatusId from tblStatus where Name like '%" & EscapeSql(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' The same fixed-GUID exclusion as in the DataTable search, applied last and ANDed with
        ' any other filters.
        If bWithOutDelete Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere += " " & strTable & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strSQL += IIf(strWhere = "", "", " where") & strWhere & " ORDER BY " & strTable & ".CreationDate "
        ' Search executes the text and returns the rows as an ArrayList.
        Return Search(strSQL)
    End Function

    ''' <summary>
    ''' Existence check: True when the account has a row with this Id whose StatusId differs from
    ''' the fixed GUID. It can also be narrowed to one AccountExpenseId. This overload reports
    ''' presence, while the other one returns the highest Id.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String, Optional ByVal strAccountExpenseId As String = "") As Boolean
        Dim arrList As New ArrayList
        Dim strSQL As String
        ' nID is an Integer written as plain text; only the account id is quoted and escaped.
        strSQL = " Select * from " & objBaseRecordObject.GetTableName & " where ID = " & nID.ToString & " and statusId <>  " & _
        "'30c0ecbb-ef4c-405f-96c1-e18f5be92439' " & _
        " and AccountId = '" & EscapeSql(strAccountId.ToString) & "'"
        ' An empty strAccountExpenseId leaves the check across the whole account.
        If strAccountExpenseId.Length > 0 Then
            strSQL &= " and AccountExpenseId = '" & EscapeSql(strAccountExpenseId) & "'"
        End If
        arrList = Search(strSQL)
        ' Any count of matching rows, one or many, gives True.
        If arrList.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Doubles every single quote so a value stays inside its quoted SQL literal. Example: it's
    ''' becomes it''s.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        ' Nothing is returned unchanged instead of calling Replace on it.
        If strValue Is Nothing Then
            Return strValue
        End If
        Return strValue.Replace("'", "''")
    End Function

End Class
