' Holds one row of tblAccountExpenseDetail as an in-memory record. Plain properties carry the
' row's column values. Parameterless functions turn the stored foreign-key Guids into related
' objects on first use: each builds the matching collection class, calls its GetById with the Guid
' as a string, casts the result and caches it in a private field, so later calls return the same
' object without another lookup. The constructor tells the inherited BaseRecord which table and
' key column to use. SetId, Copy and GetTableLevelClassName override base members so shared code
' can set the key, duplicate the record and find its collection class.
Option Strict On
Option Explicit On

Public Class AccountExpenseDetail
	Inherits TTS.BaseRecord

#Region "Variables"
    ''' <summary>
    ''' Primary key of the row; SetId writes it through the AccountExpenseDetailId property, not
    ''' directly.
    ''' </summary>
    Private m_gudAccountExpenseDetailId As Guid
    Private m_gudAccountExpenseId As Guid
    Private m_gudClientId As Guid
    Private m_gudProjectId As Guid
    Private m_gudTaskId As Guid
    Private m_gudExpenseId As Guid
    ''' <summary>
    ''' Strings start empty, dates start at 1/1/1900 and amounts at zero, so a new record has
    ''' defined values before any column is assigned.
    ''' </summary>
    Private m_strDescription As String = ""
    Private m_dtExpenseEntryDate As DateTime = #1/1/1900#
    Private m_bReimburse As Boolean = False
    Private m_gudPaymentMethodId As Guid
    Private m_gudCurrencyId As Guid
    Private m_dcAmount As Decimal = 0
    Private m_gudTaxZoneId As Guid
    Private m_dcTaxAmount As Decimal = 0
    Private m_dcNetAmount As Decimal = 0
    ''' <summary>
    ''' Quantity is kept as text, unlike the Decimal amounts, so any arithmetic on it needs a parse
    ''' first.
    ''' </summary>
    Private m_strQuantity As String = ""
    Private m_bBillable As Boolean = False
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    Private m_intId As Integer = 0
    ''' <summary>
    ''' Caches for the lookup functions below; each stays Nothing until its function first runs, and
    ''' none is cleared when the matching Id property is later changed.
    ''' </summary>
    Private m_objAccountExpense As AccountExpense
    Private m_objClient As Client
    Private m_objProject As Project
    Private m_objTask As Task
    Private m_objExpense As Expense
    Private m_objPaymentMethod As PaymentMethod
    Private m_objCurrency As Currency
    Private m_objTaxZone As TaxZone
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

    ''' <summary>
    ''' Fills the inherited table and key-column names that BaseRecord works with; every instance
    ''' gets them here, including the fresh record that Copy creates.
    ''' </summary>
    Sub New()
        m_strTableName = "tblAccountExpenseDetail"
        m_strPrimaryFieldName = "AccountExpenseDetailId"
    End Sub

#Region "Properties"
    Public Property AccountExpenseDetailId() As Guid
        Get
            Return m_gudAccountExpenseDetailId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountExpenseDetailId = Value
        End Set
    End Property

    Public Property AccountExpenseId() As Guid
        Get
            Return m_gudAccountExpenseId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountExpenseId = Value
        End Set
    End Property

    Public Property ClientId() As Guid
        Get
            Return m_gudClientId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientId = Value
        End Set
    End Property

    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property

    Public Property TaskId() As Guid
        Get
            Return m_gudTaskId
        End Get
        Set(ByVal Value As Guid)
            m_gudTaskId = Value
        End Set
    End Property

    Public Property ExpenseId() As Guid
        Get
            Return m_gudExpenseId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseId = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property ExpenseEntryDate() As DateTime
        Get
            Return m_dtExpenseEntryDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtExpenseEntryDate = Value
        End Set
    End Property

    Public Property Reimburse() As Boolean
        Get
            Return m_bReimburse
        End Get
        Set(ByVal Value As Boolean)
            m_bReimburse = Value
        End Set
    End Property

    Public Property PaymentMethodId() As Guid
        Get
            Return m_gudPaymentMethodId
        End Get
        Set(ByVal Value As Guid)
            m_gudPaymentMethodId = Value
        End Set
    End Property

    Public Property CurrencyId() As Guid
        Get
            Return m_gudCurrencyId
        End Get
        Set(ByVal Value As Guid)
            m_gudCurrencyId = Value
        End Set
    End Property

    Public Property Amount() As Decimal
        Get
            Return m_dcAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcAmount = Value
        End Set
    End Property

    Public Property TaxZoneId() As Guid
        Get
            Return m_gudTaxZoneId
        End Get
        Set(ByVal Value As Guid)
            m_gudTaxZoneId = Value
        End Set
    End Property

    Public Property TaxAmount() As Decimal
        Get
            Return m_dcTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcTaxAmount = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as assigned; nothing in this class derives it from Amount and TaxAmount.
    ''' </summary>
    Public Property NetAmount() As Decimal
        Get
            Return m_dcNetAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcNetAmount = Value
        End Set
    End Property

    Public Property Quantity() As String
        Get
            Return m_strQuantity
        End Get
        Set(ByVal Value As String)
            m_strQuantity = Value
        End Set
    End Property

    Public Property Billable() As Boolean
        Get
            Return m_bBillable
        End Get
        Set(ByVal Value As Boolean)
            m_bBillable = Value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer value kept separately from the Guid key; SetId does not touch it.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return m_intId
        End Get
        Set(ByVal Value As Integer)
            m_intId = Value
        End Set
    End Property

#End Region

#Region "Functions"
    ''' <summary>
    ''' On the first call it loads the AccountExpense whose key is AccountExpenseId and caches it;
    ''' later calls return that cached object even if AccountExpenseId has changed since. Every
    ''' lookup in this region except Status follows this pattern.
    ''' </summary>
    Public Function AccountExpense() As AccountExpense
        If m_objAccountExpense Is Nothing Then
            Dim objAccountExpenses As New AccountExpenses
            ' GetById takes the key as text, hence ToString, and CType narrows its result to
            ' AccountExpense as Option Strict requires.
            m_objAccountExpense = CType(objAccountExpenses.GetById(m_gudAccountExpenseId.ToString), AccountExpense)
        End If
        Return m_objAccountExpense
    End Function

    Public Function Client() As Client
        If m_objClient Is Nothing Then
            Dim objClients As New Clients
            m_objClient = CType(objClients.GetById(m_gudClientId.ToString), Client)
        End If
        Return m_objClient
    End Function

    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim objProjects As New Projects
            m_objProject = CType(objProjects.GetById(m_gudProjectId.ToString), Project)
        End If
        Return m_objProject
    End Function

    Public Function Task() As Task
        If m_objTask Is Nothing Then
            Dim objTasks As New Tasks
            m_objTask = CType(objTasks.GetById(m_gudTaskId.ToString), Task)
        End If
        Return m_objTask
    End Function

    Public Function Expense() As Expense
        If m_objExpense Is Nothing Then
            Dim objExpenses As New Expenses
            m_objExpense = CType(objExpenses.GetById(m_gudExpenseId.ToString), Expense)
        End If
        Return m_objExpense
    End Function

    Public Function PaymentMethod() As PaymentMethod
        If m_objPaymentMethod Is Nothing Then
            Dim objPaymentMethods As New PaymentMethods
            m_objPaymentMethod = CType(objPaymentMethods.GetById(m_gudPaymentMethodId.ToString), PaymentMethod)
        End If
        Return m_objPaymentMethod
    End Function

    Public Function Currency() As Currency
        If m_objCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objCurrency = CType(objCurrencys.GetById(m_gudCurrencyId.ToString), Currency)
        End If
        Return m_objCurrency
    End Function

    Public Function TaxZone() As TaxZone
        If m_objTaxZone Is Nothing Then
            Dim objTaxZones As New TaxZones
            m_objTaxZone = CType(objTaxZones.GetById(m_gudTaxZoneId.ToString), TaxZone)
        End If
        Return m_objTaxZone
    End Function

    ''' <summary>
    ''' Resolved through Utilities.GetStatus instead of a collection's GetById, and only the first
    ''' entry of the returned list is kept. If the list comes back empty the cache stays Nothing, so
    ''' the next call queries again rather than remembering the miss.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatus As New ArrayList
            arrStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arrStatus.Count > 0 Then
                m_objStatus = CType(arrStatus.Item(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' CreatedBy and ModifyBy both return an Employee but keep separate caches, keyed by
    ''' CreatedById and ModifyById respectively.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

#End Region

    ''' <summary>
    ''' Lets shared BaseRecord code assign a new primary key without knowing this class; only
    ''' AccountExpenseDetailId is set.
    ''' </summary>
    Public Overloads Overrides Sub SetId(PKId As Guid)
        AccountExpenseDetailId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False the result is a fresh record holding only constructor defaults, none of
    ''' this record's values. With True the fresh record is passed to the inherited Clone through a
    ''' BaseRecord variable and cast back to AccountExpenseDetail afterwards.
    ''' </summary>
    Public Overloads Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCopy As New AccountExpenseDetail
        If bClone Then
            Dim objRecord As BaseRecord = objCopy
            Clone(objRecord)
            objCopy = CType(objRecord, AccountExpenseDetail)
        End If
        Return objCopy
    End Function

    ''' <summary>
    ''' Names the collection class for this record type, the same AccountExpenseDetails class that
    ''' AccountExpenseDetailApproval uses to look these records up.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "AccountExpenseDetails"
    End Function

End Class
