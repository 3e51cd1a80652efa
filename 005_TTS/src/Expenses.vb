''' <summary>
''' get data from database
''' </summary>
Public Class Expenses
    Inherits BaseTable
    ''' <summary>
    ''' getting table structure
    ''' </summary>
    Public Sub New()
        ' Hands a new Expense to the base table. Every query in this class takes its table name
        ' from objBaseRecordObject.GetTableName() and uses it both in FROM and to qualify each
        ' filtered column.
        MyBase.New(New Expense())
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. it's
    ''' becomes it''s. Every string filter below passes through here before concatenation; numbers
    ''' and dates go through Utilities instead.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' get records from database as datatable
    ''' </summary>
    Public Function GetExpenseDataTable(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudExpenseId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudExpenseTypeId As String = "", Optional ByVal dcDefaultExpenseRate As Decimal = 0D, Optional ByVal bDisabledEditingOfRate As Boolean = False, Optional ByVal bBillable As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strExpenseType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable

        ' Builds the query in a fixed order: a SELECT list, FROM, any join text, an optional
        ' WHERE, then ORDER BY CreationDate ascending. A filter is added only when its argument
        ' differs from its default. That means a non-empty string, a positive number, True, or a
        ' date other than 1/1/1900.
        Dim strsql As String = " SELECT "
        ' Qualifying every column as table.column keeps the filters unambiguous when strJoin
        ' brings in other tables that share column names such as StatusId or AccountId.
        Dim strt As String = objBaseRecordObject.GetTableName()

        Dim strWhere As String = ""
        Dim i As Integer
        ' With no column list the query selects every column. Otherwise each entry is copied into
        ' the SELECT list exactly as given.
        If strfield Is Nothing Then
            strsql = strsql & " * FROM " & objBaseRecordObject.GetTableName()
        Else
            i = 0
            For Each str As String In strfield
                ' The last entry gets FROM appended instead of a comma, e.g. {"ID","Name"} yields
                ' " SELECT ID, Name FROM " followed by the table name.
                If i = strfield.Count - 1 Then
                    strsql = strsql & str & " FROM " & objBaseRecordObject.GetTableName()
                Else
                    strsql = strsql & str & ", "
                End If

                i = i + 1
            Next
        End If
        ' Join clauses are appended verbatim, space-separated, after FROM and before WHERE. The
        ' caller must supply complete clauses, including their ON conditions.
        If strJoin Is Nothing = False Then
            For Each st As String In strJoin
                strsql = strsql & " " & st
            Next
        End If


        ' Each filter follows the same pattern: IIf inserts " and " only when strWhere already
        ' holds a condition, so the first condition has no leading connector. String filters read
        ' Length, so they must be empty rather than Nothing to be skipped.
        If gudExpenseId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ExpenseId = '" & SqlText(gudExpenseId) & "'"
        End If
        If intID > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ID = " & intID & ""
        End If
        If strName.Length > 0 Then
            ' A LIKE with % on both sides, so any Name containing the text matches, not only an
            ' exact name.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".Name like '%" & SqlText(strName) & "%'"
        End If
        If gudExpenseTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ExpenseTypeId = '" & SqlText(gudExpenseTypeId) & "'"
        End If
        ' Only a rate above zero is filtered, so a zero or negative default rate cannot be
        ' searched for.
        If dcDefaultExpenseRate > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".DefaultExpenseRate = " & Utilities.SqlNumber(dcDefaultExpenseRate) & ""
        End If
        ' This flag is tested only when True, so the comparison is always against 1; rows with the
        ' flag off cannot be selected through this parameter. The same applies to Billable below.
        If bDisabledEditingOfRate = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".DisabledEditingOfRate = " & If(bDisabledEditingOfRate, "1", "0") & ""
        End If
        If bBillable = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".Billable = " & If(bBillable, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        ' 1/1/1900 acts as "no filter". Any other date is compared for exact equality with the
        ' SqlDate text, so a time portion must match too.
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strExpenseType.Length > 0 Then
            ' Filters by the name of the related expense type rather than its id. It uses a
            ' substring match inside a subquery on tblExpenseType; status and account names below
            ' work the same way.
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ExpenseTypeId in (Select ExpenseTypeId from tblExpenseType where Name like '%" & SqlText(strExpenseType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        ' Added last and on by default, this excludes rows whose StatusId equals the fixed id
        ' literal. Pass False to include them.
        If bWithOutDelete = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strt & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If

        ' WHERE is added only when a condition exists. For example, gudExpenseId "x" with the
        ' default bWithOutDelete gives " where  t.ExpenseId = 'x' and  t.StatusId  <> '…'".
        strsql = strsql + IIf(strWhere = "", "", " where") + strWhere
        strsql = strsql & " ORDER BY " & strt & ".CreationDate"

        ' Only the first table of the returned DataSet is used.
        Dim ds As DataTable = GetDataSet(strsql).Tables(0)
        Return ds
    End Function
    ''' <summary>
    ''' Applies the same filters and defaults as GetExpenseDataTable, but always selects every
    ''' column with no joins. It returns Search's ArrayList instead of a DataTable.
    ''' </summary>
    Public Function GetExpenses(Optional ByVal bWithOutDelete As Boolean = True, Optional ByVal gudExpenseId As String = "", Optional ByVal intID As Integer = 0, Optional ByVal strName As String = "", Optional ByVal gudExpenseTypeId As String = "", Optional ByVal dcDefaultExpenseRate As Decimal = 0D, Optional ByVal bDisabledEditingOfRate As Boolean = False, Optional ByVal bBillable As Boolean = False, Optional ByVal gudStatusId As String = "", Optional ByVal dtStatusChangeDate As DateTime = #1/1/1900#, Optional ByVal dtCreationDate As DateTime = #1/1/1900#, Optional ByVal gudCreatedById As String = "", Optional ByVal dtModificationDate As DateTime = #1/1/1900#, Optional ByVal gudModifyById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strExpenseType As String = "", Optional ByVal strStatus As String = "", Optional ByVal strAccount As String = "") As ArrayList
        Dim strsql As String = " SELECT * FROM " & objBaseRecordObject.GetTableName()
        Dim strt As String = objBaseRecordObject.GetTableName()

        Dim strWhere As String = ""

        If gudExpenseId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ExpenseId = '" & SqlText(gudExpenseId) & "'"
        End If
        If intID > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ID = " & intID & ""
        End If
        If strName.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".Name like '%" & SqlText(strName) & "%'"
        End If
        If gudExpenseTypeId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ExpenseTypeId = '" & SqlText(gudExpenseTypeId) & "'"
        End If
        If dcDefaultExpenseRate > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".DefaultExpenseRate = " & Utilities.SqlNumber(dcDefaultExpenseRate) & ""
        End If
        If bDisabledEditingOfRate = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".DisabledEditingOfRate = " & If(bDisabledEditingOfRate, "1", "0") & ""
        End If
        If bBillable = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".Billable = " & If(bBillable, "1", "0") & ""
        End If
        If gudStatusId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".StatusId = '" & SqlText(gudStatusId) & "'"
        End If
        If dtStatusChangeDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".StatusChangeDate = '" & Utilities.SqlDate(dtStatusChangeDate) & "'"
        End If
        If dtCreationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".CreationDate = '" & Utilities.SqlDate(dtCreationDate) & "'"
        End If
        If gudCreatedById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".CreatedById = '" & SqlText(gudCreatedById) & "'"
        End If
        If dtModificationDate <> #1/1/1900# Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ModificationDate = '" & Utilities.SqlDate(dtModificationDate) & "'"
        End If
        If gudModifyById.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ModifyById = '" & SqlText(gudModifyById) & "'"
        End If
        If gudAccountId.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".AccountId = '" & SqlText(gudAccountId) & "'"
        End If
        If strExpenseType.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".ExpenseTypeId in (Select ExpenseTypeId from tblExpenseType where Name like '%" & SqlText(strExpenseType) & "%')"
        End If
        If strStatus.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".StatusId in (Select StatusId from tblStatus where Name like '%" & SqlText(strStatus) & "%')"
        End If
        If strAccount.Length > 0 Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ") & " " & strt & ".AccountId in (Select AccountId from tblAccount where Name like '%" & SqlText(strAccount) & "%')"
        End If
        If bWithOutDelete = True Then
            strWhere = strWhere & IIf(strWhere = "", "", " and ")
            strWhere = strWhere & " " & strt & ".StatusId  <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'"
        End If
        strsql = strsql + IIf(strWhere = "", "", " where") + strWhere
        ' Newest first here, whereas GetExpenseDataTable sorts oldest first.
        strsql = strsql & " ORDER BY " & strt & ".CreationDate  DESC"
        Return Search(strsql)
    End Function
    ''' <summary>
    ''' Returns True when at least one row in the given account has this ID, ignoring rows with the
    ''' fixed excluded StatusId.
    ''' </summary>
    Public Function IDCheck(ByVal nID As Integer, ByVal strAccountId As String) As Boolean
        Dim arydoc As New ArrayList
        Dim strsql As String = " Select * from " & objBaseRecordObject.GetTableName() & " where ID = " & nID.ToString() & " and statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString()) & "'"

        arydoc = Search(strsql)

        If arydoc.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    Public Function IDCheck(ByVal strAccountId As String) As Integer
        ' Returns the highest ID in the account among rows without the excluded StatusId. isnull
        ' turns the NULL that MAX gives for no rows into 0.
        Dim strsql As String = " Select isnull(MAX(ID),0) AS ID  from " & objBaseRecordObject.GetTableName() & " where statusId <> '30c0ecbb-ef4c-405f-96c1-e18f5be92439'  and AccountId = '" & SqlText(strAccountId.ToString()) & "'"
        Dim D As DataTable

        D = GetDataSet(strsql).Tables(0)
        ' An aggregate query without GROUP BY always returns exactly one row, so Rows(0) exists
        ' even when the account has no expenses.
        Return CInt(D.Rows(0)("ID"))
    End Function
End Class
