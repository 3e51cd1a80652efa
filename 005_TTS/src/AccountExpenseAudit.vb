''' <summary>
''' Holds one row of tblAccountExpenseAudit: a single field change on an account expense, stored as
''' the field name with its old and new values as text, plus an update date, the updating employee
''' and the account. Its three Guid keys each have a loader that fetches the related expense,
''' employee or account through its collection class on the first call and caches it, in the same
''' pattern as AccountExpense. The overrides at the end give BaseRecord the key setter, a copy and
''' the name of the AccountExpenseAudits collection.
''' </summary>
Public Class AccountExpenseAudit
    Inherits BaseRecord

    Private m_gudAccountExpenseAuditId As System.Guid
    Private m_gudAccountExpenseId As System.Guid
    Private m_dtUpdateDate As DateTime = #1/1/1900#
    Private m_strFieldName As String = ""
    ''' <summary>
    ''' Both values are text whatever the audited field's type, so any comparison or sort on them
    ''' works on strings, not on numbers or dates.
    ''' </summary>
    Private m_strOldValue As String = ""
    Private m_strNewValue As String = ""
    Private m_gudUpdateById As System.Guid
    Private m_gudAccountId As System.Guid
    Private m_objAccountExpense As AccountExpense
    Private m_objUpdateBy As Employee
    Private m_objAccount As Account


    Public Sub New()
        MyBase.New()
        m_strTableName = "tblAccountExpenseAudit"
        m_strPrimaryFieldName = "AccountExpenseAuditId"
    End Sub

    Public Property AccountExpenseAuditId() As System.Guid
        Get
            Return m_gudAccountExpenseAuditId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountExpenseAuditId = Value
        End Set
    End Property
    Public Property AccountExpenseId() As System.Guid
        Get
            Return m_gudAccountExpenseId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountExpenseId = Value
        End Set
    End Property
    Public Property UpdateDate() As DateTime
        Get
            Return m_dtUpdateDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtUpdateDate = Value
        End Set
    End Property
    Public Property FieldName() As String
        Get
            Return m_strFieldName
        End Get
        Set(ByVal Value As String)
            m_strFieldName = Value
        End Set
    End Property
    Public Property OldValue() As String
        Get
            Return m_strOldValue
        End Get
        Set(ByVal Value As String)
            m_strOldValue = Value
        End Set
    End Property
    Public Property NewValue() As String
        Get
            Return m_strNewValue
        End Get
        Set(ByVal Value As String)
            m_strNewValue = Value
        End Set
    End Property
    Public Property UpdateById() As System.Guid
        Get
            Return m_gudUpdateById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudUpdateById = Value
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
    ''' Loads the audited expense by AccountExpenseId on the first call. A Nothing result is not
    ''' cached, so the lookup repeats on each call until one is found. A later change to
    ''' AccountExpenseId does not reload the expense.
    ''' </summary>
    Public Function AccountExpense() As AccountExpense
        If m_objAccountExpense Is Nothing Then
            Dim objAccountExpenses As New AccountExpenses
            m_objAccountExpense = objAccountExpenses.GetById(m_gudAccountExpenseId.ToString)
        End If
        Return m_objAccountExpense
    End Function
    Public Function UpdateBy() As Employee
        If m_objUpdateBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objUpdateBy = objEmployees.GetById(m_gudUpdateById.ToString)
        End If
        Return m_objUpdateBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    Public Overrides Sub SetId(PKId As System.Guid)
        AccountExpenseAuditId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new empty audit record unless bClone is set; in that case the inherited Clone
    ''' works on it through a BaseRecord reference before it is cast back.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim new_object As New AccountExpenseAudit
        If bClone Then
            Dim base_object As BaseRecord = new_object
            Clone(base_object)
            new_object = base_object
        End If
        Return new_object
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "AccountExpenseAudits"
    End Function

End Class
