''' <summary>
''' Two classes describe one audit entry for an account expense detail and its table.
''' AccountExpenseDetailAudit holds the entry's keys, amount, the changed field name with its old
''' and new text, who changed it, and when. It also loads related detail, project, expense, employee
''' and account records on demand. AccountExpenseDetailAudits, defined below, is handed a fresh
''' record at construction and uses it for the table and key names. It builds filtered SELECT and
''' DELETE statements as strings and runs them through BaseTable.
''' </summary>
Public Class AccountExpenseDetailAudit
Inherits BaseRecord

#Region "Variables"
    ''' <summary>
    ''' Primary key of this audit row; SetId writes it through the AccountExpenseDetailAuditId
    ''' property.
    ''' </summary>
    Private m_gudAccountExpenseDetailAuditId As Guid
    Private m_gudAccountExpenseDetailId As Guid
    ''' <summary>
    ''' 1/1/1900 serves as the "no date" value; the query builders below skip the UpdateDate filter
    ''' when given this exact date.
    ''' </summary>
    Private m_dtUpdateDate As DateTime = #1/1/1900#
    Private m_gudProjectId As Guid
    Private m_gudExpenseId As Guid
    ''' <summary>
    ''' Starts at zero; the query builders only filter on Amount when the value is above zero.
    ''' </summary>
    Private m_dcAmount As Decimal = 0
    ''' <summary>
    ''' FieldName, OldValue and NewValue start as empty strings rather than Nothing, so callers can
    ''' read their Length without a null check.
    ''' </summary>
    Private m_strFieldName As String = ""
    Private m_strOldValue As String = ""
    Private m_strNewValue As String = ""
    Private m_gudUpdateById As Guid
    Private m_gudAccountId As Guid
#End Region 'Variables

    ' ********************************************************************************
    ' C'tor/D'tor
    ' ********************************************************************************
#Region "C'tor/D'tor"

#End Region 'C'tor/D'tor
    Public Sub New()
        ' Sets the table name and primary key column fields inherited from BaseRecord. These are
        ' the names the collection class reads back when it builds its SQL text.
        m_strTableName = "tblAccountExpenseDetailAudit"
        m_strPrimaryFieldName = "AccountExpenseDetailAuditId"
    End Sub 'New

    ' ********************************************************************************
    ' Properties
    ' ********************************************************************************
#Region "Properties"

    ' *****************************************************************************
    ' AccountExpenseDetailAuditId
    ' *****************************************************************************
    Public Property AccountExpenseDetailAuditId() As Guid
        Get
            Return m_gudAccountExpenseDetailAuditId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountExpenseDetailAuditId = Value
        End Set
    End Property 'AccountExpenseDetailAuditId

    ' *****************************************************************************
    ' AccountExpenseDetailId
    ' *****************************************************************************
    Public Property AccountExpenseDetailId() As Guid
        Get
            Return m_gudAccountExpenseDetailId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountExpenseDetailId = Value
        End Set
    End Property 'AccountExpenseDetailId

    ' *****************************************************************************
    ' UpdateDate
    ' *****************************************************************************
    Public Property UpdateDate() As DateTime
        Get
            Return m_dtUpdateDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtUpdateDate = Value
        End Set
    End Property 'UpdateDate

    ' *****************************************************************************
    ' ProjectId
    ' *****************************************************************************
    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property 'ProjectId

    ' *****************************************************************************
    ' ExpenseId
    ' *****************************************************************************
    Public Property ExpenseId() As Guid
        Get
            Return m_gudExpenseId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseId = Value
        End Set
    End Property 'ExpenseId

    ' *****************************************************************************
    ' Amount
    ' *****************************************************************************
    Public Property Amount() As Decimal
        Get
            Return m_dcAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcAmount = Value
        End Set
    End Property 'Amount

    ' *****************************************************************************
    ' FieldName
    ' *****************************************************************************
    Public Property FieldName() As String
        Get
            Return m_strFieldName
        End Get
        Set(ByVal Value As String)
            m_strFieldName = Value
        End Set
    End Property 'FieldName

    ' *****************************************************************************
    ' OldValue
    ' *****************************************************************************
    Public Property OldValue() As String
        Get
            Return m_strOldValue
        End Get
        Set(ByVal Value As String)
            m_strOldValue = Value
        End Set
    End Property 'OldValue

    ' *****************************************************************************
    ' NewValue
    ' *****************************************************************************
    Public Property NewValue() As String
        Get
            Return m_strNewValue
        End Get
        Set(ByVal Value As String)
            m_strNewValue = Value
        End Set
    End Property 'NewValue

    ' *****************************************************************************
    ' UpdateById
    ' *****************************************************************************
    Public Property UpdateById() As Guid
        Get
            Return m_gudUpdateById
        End Get
        Set(ByVal Value As Guid)
            m_gudUpdateById = Value
        End Set
    End Property 'UpdateById

    ' *****************************************************************************
    ' AccountId
    ' *****************************************************************************
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property 'AccountId

    ' Foreign Table Objects
    Private m_objAccountExpenseDetail As AccountExpenseDetail
    ''' <summary>
    ''' Fetches the linked detail record on first call and keeps it for later calls, so repeated
    ''' access costs one lookup. Changing AccountExpenseDetailId afterwards does not clear the
    ''' cached object, so the old record is still returned.
    ''' </summary>
    Public Function AccountExpenseDetail() As AccountExpenseDetail
        ' A lookup that yields Nothing leaves the cache empty, so the next call queries again.
        If m_objAccountExpenseDetail Is Nothing Then
            Dim tblAccountExpenseDetails As New AccountExpenseDetails
            ' The Guid is passed as its string form because the table class's GetById takes a
            ' string key.
            m_objAccountExpenseDetail = tblAccountExpenseDetails.GetById(m_gudAccountExpenseDetailId.ToString)
        End If
        Return m_objAccountExpenseDetail
    End Function

    Private m_objProject As Project
    ''' <summary>
    ''' Same load-once pattern as AccountExpenseDetail, keyed on ProjectId.
    ''' </summary>
    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim tblProjects As New Projects
            m_objProject = tblProjects.GetById(m_gudProjectId.ToString)
        End If
        Return m_objProject
    End Function

    Private m_objExpense As Expense
    ''' <summary>
    ''' Same load-once pattern, keyed on ExpenseId.
    ''' </summary>
    Public Function Expense() As Expense
        If m_objExpense Is Nothing Then
            Dim tblExpenses As New Expenses
            m_objExpense = tblExpenses.GetById(m_gudExpenseId.ToString)
        End If
        Return m_objExpense
    End Function

    Private m_objUpdateBy As Employee
    ''' <summary>
    ''' Resolves UpdateById against the employee table, so the user who made the change is an
    ''' Employee record.
    ''' </summary>
    Public Function UpdateBy() As Employee
        If m_objUpdateBy Is Nothing Then
            Dim tblEmployees As New Employees
            m_objUpdateBy = tblEmployees.GetById(m_gudUpdateById.ToString)
        End If
        Return m_objUpdateBy
    End Function

    Private m_objAccount As Account
    ''' <summary>
    ''' Same load-once pattern, keyed on AccountId.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim tblAccounts As New Accounts
            m_objAccount = tblAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

#End Region 'Properties

    ' ********************************************************************************
    ' Methods
    ' ********************************************************************************
#Region "Methods"

    ' *****************************************************************************
    ' Sub:		SetId
    ' 
    ' Purpose:	Sets the primary key id
    ' *****************************************************************************
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ' Routes through the property rather than the field, so any later logic placed in the
        ' setter also runs here.
        AccountExpenseDetailAuditId = PKId
    End Sub 'SetId

    ' *****************************************************************************
    ' Function:	Copy
    ' 
    ' Purpose:	Copies current object
    ' *****************************************************************************
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        ' Without bClone the caller gets a blank AccountExpenseDetailAudit of the same type; only
        ' with bClone is Clone asked to fill it from this instance.
        Dim objNew As New AccountExpenseDetailAudit
        If bClone Then Clone(objNew)
        Return objNew
    End Function 'Copy

    ' *****************************************************************************
    ' Function:	GetTableLevelClassName
    ' 
    ' Purpose:	Returns table level class name
    ' *****************************************************************************
    Public Overrides Function GetTableLevelClassName() As String
        ' Must match the name of the collection class below so that code working from the record
        ' can find its table class.
        Return "AccountExpenseDetailAudits"
    End Function 'GetTableLevelClassName

#End Region 'Methods

End Class 'AccountExpenseDetailAudit

''' <summary>
''' Query class for the audit table. Each query builds its SQL text from optional filters, and any
''' filter left at its default is dropped from the WHERE clause.
''' </summary>
Public Class AccountExpenseDetailAudits
Inherits BaseTable

#Region "Variables"
#End Region 'Variables

    ' ********************************************************************************
    ' C'tor/D'tor
    ' ********************************************************************************
#Region "C'tor/D'tor"

#End Region 'C'tor/D'tor
    Public Sub New()
        ' Gives the base class a new record instance; the methods below read table and primary key
        ' names from objBaseRecordObject.
        MyBase.New(New AccountExpenseDetailAudit)
    End Sub 'New

    ' ********************************************************************************
    ' Properties
    ' ********************************************************************************
#Region "Properties"

#End Region 'Properties

    ' ********************************************************************************
    ' Methods
    ' ********************************************************************************
#Region "Methods"

    ' *****************************************************************************
    ' Function:	EscapeSql
    ' 
    ' Purpose:	Doubles single quotes in a value placed inside a SQL string literal
    ' *****************************************************************************
    Private Shared Function EscapeSql(ByVal strValue As String) As String
        ' Doubles every single quote so the value stays inside its quoted literal, for example
        ' O'Brien becomes O''Brien.
        Return Replace(strValue, "'", "''")
    End Function 'EscapeSql

    ' *****************************************************************************
    ' Function:	GetAccountExpenseDetailAuditDataTable
    ' 
    ' Arguments: AccountExpenseDetailAuditId, AccountExpenseDetailId, AccountExpenseId, UpdateDate, ProjectId, ExpenseId, Amount, FieldName, OldValue, NewValue, UpdateById, and AccountId
    '
    ' Returns: DataTable
    '
    ' Purpose:	Returns a DataTable of AccountExpenseDetailAudits
    ' *****************************************************************************
    Public Function GetAccountExpenseDetailAuditDataTable(Optional ByVal gudAccountExpenseDetailAuditId As String = "", Optional ByVal gudAccountExpenseDetailId As String = "", Optional gudAccountExpenseId As String = "", Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, Optional ByVal gudProjectId As String = "", Optional ByVal gudExpenseId As String = "", Optional ByVal dcAmount As Decimal = 0, Optional ByVal strFieldName As String = "", Optional ByVal strOldValue As String = "", Optional ByVal strNewValue As String = "", Optional ByVal gudUpdateById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strAccountExpenseDetail As String = "", Optional ByVal strProject As String = "", Optional ByVal strExpense As String = "", Optional ByVal strUpdateBy As String = "", Optional ByVal strAccount As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable

        ' Build sql
        Dim strSQL As String = " SELECT "

        ' The table name is read once and used to qualify every column in the WHERE clause, which
        ' keeps column names unambiguous when joins are added.
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        Dim intCount As Integer
        Dim strFieldSQL As String
        Dim strJoinSQL As String

        ' With no field list the query selects every column, so " SELECT " becomes " SELECT * FROM
        ' " plus the table name.
        If strfield Is Nothing Then
            strSQL &= " * FROM " & objBaseRecordObject.GetTableName
        Else
            ' Counts items so the last one is followed by FROM instead of a comma. For the list
            ' {"A","B"} the text becomes " SELECT A, B FROM " plus the table name.
            intCount = 0
            For Each strFieldSQL In strfield
                If intCount = strfield.Count - 1 Then
                    strSQL &= strFieldSQL & " FROM " & objBaseRecordObject.GetTableName
                Else
                    strSQL &= strFieldSQL & ", "
                End If
                intCount = intCount + 1
            Next
        End If

        ' Join clauses are added after FROM and before WHERE, each with a leading space, so
        ' callers pass complete text such as an INNER JOIN with its ON condition.
        If Not strJoin Is Nothing Then
            For Each strJoinSQL In strJoin
                strSQL = strSQL & " " & strJoinSQL
            Next
        End If

        ' Build SQL Where clause
        ' The AccountExpenseDetailAuditId
        If gudAccountExpenseDetailAuditId.Length > 0 Then
            ' Adds " and " only when an earlier filter exists, so the first condition has no
            ' leading conjunction. The same two-line pattern repeats for every filter below.
            strWhere += IIf(strWhere = "", "", " and ")
            ' ID filters compare the text exactly, so a caller must pass the key in the database's
            ' string form.
            strWhere &= " " & strTableName & ".AccountExpenseDetailAuditId = '" & EscapeSql(gudAccountExpenseDetailAuditId) & "'"
        End If

        ' The AccountExpenseDetailId
        If gudAccountExpenseDetailId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountExpenseDetailId = '" & EscapeSql(gudAccountExpenseDetailId) & "'"
        End If

        ' The UpdateDate
        If dtUpdateDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Date filters are formatted by Utilities.SqlDate and match exactly on UpdateDate; the
            ' 1/1/1900 default disables this filter.
            strWhere &= " " & strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If

        ' The ProjectId
        If gudProjectId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If

        ' The ExpenseId
        If gudExpenseId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ExpenseId = '" & EscapeSql(gudExpenseId) & "'"
        End If

        ' The Amount
        If dcAmount > 0 Then
            ' Because only positive amounts filter, there is no way to search for a zero or
            ' negative Amount here.
            strWhere += IIf(strWhere = "", "", " and ")
            ' The amount goes in unquoted as a number formatted by Utilities.SqlNumber.
            strWhere &= " " & strTableName & ".Amount = " & Utilities.SqlNumber(dcAmount) & ""
        End If

        ' The FieldName
        If strFieldName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Text filters use LIKE with % on both sides, so "Amt" matches any FieldName that
            ' contains Amt anywhere.
            strWhere &= " " & strTableName & ".FieldName like '%" & EscapeSql(strFieldName) & "%'"
        End If

        ' The OldValue
        If strOldValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".OldValue like '%" & EscapeSql(strOldValue) & "%'"
        End If

        ' The NewValue
        If strNewValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".NewValue like '%" & EscapeSql(strNewValue) & "%'"
        End If

        ' The UpdateById
        If gudUpdateById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".UpdateById = '" & EscapeSql(gudUpdateById) & "'"
        End If

        ' The AccountId
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        ' The AccountExpenseDetail
        If gudAccountExpenseId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' This filter reaches one level up: it keeps audit rows whose detail belongs to the
            ' given AccountExpenseId, found through a subquery on the detail table.
            strWhere &= " " & strTableName & ".AccountExpenseDetailId in (Select AccountExpenseDetailId from tblAccountExpenseDetail where AccountExpenseId = '" & EscapeSql(gudAccountExpenseId) & "')"
        End If

        If strAccountExpenseDetail.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Name filters on related tables work through IN subqueries on the related table's
            ' key, so no join is needed and each audit row appears at most once.
            strWhere &= " " & strTableName & ".AccountExpenseDetailId in (Select AccountExpenseDetailId from tblAccountExpenseDetail where Name like '%" & EscapeSql(strAccountExpenseDetail) & "%')"
        End If

        ' The Project
        If strProject.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If

        ' The Expense
        If strExpense.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ExpenseId in (Select ExpenseId from tblExpense where Name like '%" & EscapeSql(strExpense) & "%')"
        End If

        ' The UpdateBy
        If strUpdateBy.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            ' Matches against first name, a space, then last name, so "Ann Lee" finds an employee
            ' with FirstName Ann and LastName Lee.
            strWhere &= " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strUpdateBy) & "%')"
        End If

        ' The Account
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' Every condition starts with a space, so " where" needs none after it. With ProjectId
        ' "abc" and FieldName "Amt", the text ends "where T.ProjectId = 'abc' and  T.FieldName
        ' like '%Amt%'", T being the table name.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere

        ' Returns only the first table of the result set, which is the one produced by the single
        ' SELECT.
        Return GetDataSet(strSQL).Tables(0)

    End Function

    ''' <summary>
    ''' Same filters as GetAccountExpenseDetailAuditDataTable, without the AccountExpenseId filter,
    ''' column list or joins. It always selects every column and returns the rows through Search as
    ''' an ArrayList.
    ''' </summary>
    Public Function GetAccountExpenseDetailAudits(Optional ByVal gudAccountExpenseDetailAuditId As String = "", Optional ByVal gudAccountExpenseDetailId As String = "", Optional ByVal dtUpdateDate As DateTime = #1/1/1900#, Optional ByVal gudProjectId As String = "", Optional ByVal gudExpenseId As String = "", Optional ByVal dcAmount As Decimal = 0, Optional ByVal strFieldName As String = "", Optional ByVal strOldValue As String = "", Optional ByVal strNewValue As String = "", Optional ByVal gudUpdateById As String = "", Optional ByVal gudAccountId As String = "", Optional ByVal strAccountExpenseDetail As String = "", Optional ByVal strProject As String = "", Optional ByVal strExpense As String = "", Optional ByVal strUpdateBy As String = "", Optional ByVal strAccount As String = "") As ArrayList

        ' Build sql
        Dim strSQL As String = " SELECT * FROM " & objBaseRecordObject.GetTableName
        ' As above, columns in every condition are qualified with this table name.
        Dim strTableName As String = objBaseRecordObject.GetTableName
        Dim strWhere As String = ""

        ' Build SQL Where clause
        ' The AccountExpenseDetailAuditId
        If gudAccountExpenseDetailAuditId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountExpenseDetailAuditId = '" & EscapeSql(gudAccountExpenseDetailAuditId) & "'"
        End If

        ' The AccountExpenseDetailId
        If gudAccountExpenseDetailId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountExpenseDetailId = '" & EscapeSql(gudAccountExpenseDetailId) & "'"
        End If

        ' The UpdateDate
        If dtUpdateDate <> #1/1/1900# Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".UpdateDate = '" & Utilities.SqlDate(dtUpdateDate) & "'"
        End If

        ' The ProjectId
        If gudProjectId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ProjectId = '" & EscapeSql(gudProjectId) & "'"
        End If

        ' The ExpenseId
        If gudExpenseId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ExpenseId = '" & EscapeSql(gudExpenseId) & "'"
        End If

        ' The Amount
        If dcAmount > 0 Then
            ' Amount filters only when positive, as in the DataTable query.
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".Amount = " & Utilities.SqlNumber(dcAmount) & ""
        End If

        ' The FieldName
        If strFieldName.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".FieldName like '%" & EscapeSql(strFieldName) & "%'"
        End If

        ' The OldValue
        If strOldValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".OldValue like '%" & EscapeSql(strOldValue) & "%'"
        End If

        ' The NewValue
        If strNewValue.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".NewValue like '%" & EscapeSql(strNewValue) & "%'"
        End If

        ' The UpdateById
        If gudUpdateById.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".UpdateById = '" & EscapeSql(gudUpdateById) & "'"
        End If

        ' The AccountId
        If gudAccountId.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountId = '" & EscapeSql(gudAccountId) & "'"
        End If

        ' The AccountExpenseDetail
        If strAccountExpenseDetail.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountExpenseDetailId in (Select AccountExpenseDetailId from tblAccountExpenseDetail where Name like '%" & EscapeSql(strAccountExpenseDetail) & "%')"
        End If

        ' The Project
        If strProject.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ProjectId in (Select ProjectId from tblProject where ProjectName like '%" & EscapeSql(strProject) & "%')"
        End If

        ' The Expense
        If strExpense.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".ExpenseId in (Select ExpenseId from tblExpense where Name like '%" & EscapeSql(strExpense) & "%')"
        End If

        ' The UpdateBy
        If strUpdateBy.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".UpdateById in (Select EmployeeId from tblEmployee where FirstName + ' ' + LastName like '%" & EscapeSql(strUpdateBy) & "%')"
        End If

        ' The Account
        If strAccount.Length > 0 Then
            strWhere += IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountId in (Select AccountId from tblAccount where Name like '%" & EscapeSql(strAccount) & "%')"
        End If

        ' Joins the conditions exactly as in the DataTable query; with no filters given, the
        ' statement selects the whole table.
        strSQL = strSQL + IIf(strWhere = "", "", " where") + strWhere

        ' Search is given the full statement text and turns the result into the list the caller
        ' gets back.
        Return Search(strSQL)

    End Function 'GetAccountExpenseDetailAudits

    ' *****************************************************************************
    ' Function:	DeleteAccountExpenseDetailAudit
    ' 
    ' Purpose:	Deletes a specific AccountExpenseDetailAudit
    ' *****************************************************************************
    Public Function DeleteAccountExpenseDetailAudit(ByVal intAccountExpenseDetailAuditId As String) As Boolean

        Dim strSQL As String
        ' Deletes by the primary key column name taken from the record, so the statement matches
        ' at most one row when that column is unique. The id is quoted and escaped like the string
        ' filters.
        strSQL = " Delete from " & objBaseRecordObject.GetTableName & _
            " where " & objBaseRecordObject.GetPrimaryFieldName & " = '" & _
            EscapeSql(intAccountExpenseDetailAuditId) & "'"

        ' The Boolean from ExecuteSQL is passed back unchanged as the result of the delete.
        Return ExecuteSQL(strSQL)

    End Function 'DeleteAccountExpenseDetailAudit

#End Region 'Methods

End Class 'AccountExpenseDetailAudits
