''' <summary>
''' Holds one row of tblAccountExpense, keyed by AccountExpenseId, as plain properties plus Guid
''' foreign keys for the employee, reimbursement currency, status, creator, last modifier and
''' account. Each of those keys has a loader function that fetches the related object on its first
''' call and keeps it in a private field for later calls. The loaders use the matching collection
''' class's GetById, except for status, which uses Utilities.GetStatus. The constructor stores the
''' table and key column names in inherited fields. SetId, Copy and GetTableLevelClassName fill in
''' the overridable hooks of BaseRecord.
''' </summary>
Public Class AccountExpense
    Inherits BaseRecord

    Private m_gudAccountExpenseId As System.Guid
    Private m_gudEmployeeId As System.Guid
    Private m_strDescription As String = ""
    ''' <summary>
    ''' 1/1/1900 is the unset value for every date in this record, and AccountExpenseAudits treats
    ''' that same date as "no filter", so it cannot serve as a real date.
    ''' </summary>
    Private m_dtExpenseDate As DateTime = #1/1/1900#
    Private m_gudReimbursementCurrencyId As System.Guid
    Private m_dcTotalReimbursement As Decimal = 0.0
    Private m_gudStatusId As System.Guid
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid
    ''' <summary>
    ''' Cached related objects, each filled on the first call to its loader function and then kept;
    ''' nothing clears them when the matching Id property is later set.
    ''' </summary>
    Private m_objEmployee As Employee
    Private m_objReimbursementCurrency As Currency
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account


    Public Sub New()
        MyBase.New()
        ' The collection classes build their SELECT and DELETE text from the record's table and
        ' key column names, so these two strings must match the database exactly.
        m_strTableName = "tblAccountExpense"
        m_strPrimaryFieldName = "AccountExpenseId"
    End Sub

    Public Property AccountExpenseId() As System.Guid
        Get
            Return m_gudAccountExpenseId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountExpenseId = Value
        End Set
    End Property
    Public Property EmployeeId() As System.Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudEmployeeId = Value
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
    Public Property ExpenseDate() As DateTime
        Get
            Return m_dtExpenseDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtExpenseDate = Value
        End Set
    End Property
    Public Property ReimbursementCurrencyId() As System.Guid
        Get
            Return m_gudReimbursementCurrencyId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudReimbursementCurrencyId = Value
        End Set
    End Property
    Public Property TotalReimbursement() As Decimal
        Get
            Return m_dcTotalReimbursement
        End Get
        Set(ByVal Value As Decimal)
            m_dcTotalReimbursement = Value
        End Set
    End Property
    Public Property StatusId() As System.Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As System.Guid)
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
    Public Property CreatedById() As System.Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As System.Guid)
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
    Public Property ModifyById() As System.Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property
    Public Property AccountId() As System.Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the employee by EmployeeId on the first call and returns the cached object after that.
    ''' If GetById gives Nothing, the field stays empty and the next call queries again. Changing
    ''' EmployeeId after a load leaves the old employee cached, and the same holds for every loader
    ''' below.
    ''' </summary>
    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim objEmployees As New Employees
            m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString)
        End If
        Return m_objEmployee
    End Function
    Public Function ReimbursementCurrency() As Currency
        If m_objReimbursementCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objReimbursementCurrency = objCurrencys.GetById(m_gudReimbursementCurrencyId.ToString)
        End If
        Return m_objReimbursementCurrency
    End Function
    ''' <summary>
    ''' Utilities.GetStatus returns a list, and only its first entry is kept; an empty list leaves
    ''' the status Nothing, so a later call queries again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arlStatus As New ArrayList
            arlStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arlStatus.Count > 0 Then
                m_objStatus = arlStatus(0)
            End If
        End If
        Return m_objStatus
    End Function
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets base-class code assign a new primary key without knowing this class's key property.
    ''' </summary>
    Public Overrides Sub SetId(PKId As System.Guid)
        AccountExpenseId = PKId
    End Sub

    ''' <summary>
    ''' Without bClone the result is a fresh AccountExpense with default values. With bClone the
    ''' fresh object is passed as a BaseRecord to the inherited Clone and then cast back, so
    ''' whatever Clone fills in ends up on the returned copy.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim new_object As New AccountExpense
        If bClone Then
            Dim base_object As BaseRecord = new_object
            Clone(base_object)
            new_object = base_object
        End If
        Return new_object
    End Function

    ''' <summary>
    ''' Names the collection class that serves this record, the same AccountExpenses class that
    ''' AccountExpenseAudit uses to load an expense.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "AccountExpenses"
    End Function

End Class
