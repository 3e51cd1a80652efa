''' <summary>
''' InvoiceExpense is a single record of the tblInvoiceExpense table, keyed by InvoiceExpenseId. It
''' keeps amounts, tax code ids, status and audit values in private fields, each behind a plain
''' property with no validation. The constructor sets the table and primary field names, and the
''' overrides supply key assignment, copying and the name of the matching table-level class for
''' BaseRecord to use.
''' </summary>
Public Class InvoiceExpense
    Inherits BaseRecord

    ''' <summary>
    ''' The billable and actual amounts are kept apart and start at zero, and no code here links one
    ''' to the other.
    ''' </summary>
    Private m_dcBillableAmount As Decimal
    ''' <summary>
    ''' Every Guid field starts as Guid.Empty until it is set.
    ''' </summary>
    Private m_gudTaxCode1Id As Guid
    Private m_gudTaxCodeId As Guid
    Private m_dcActualAmount As Decimal
    Private m_strDescription As String
    Private m_gudExpenseTypeId As Guid
    Private m_gudExpenseId As Guid
    Private m_gudProjectId As Guid
    Private m_gudInvoiceId As Guid
    Private m_gudInvoiceExpenseId As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The date fields start at 1/1/1900 instead of Date.MinValue, so a date that was never set
    ''' reads as that fixed value.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    Sub New()

        ' These two names are what BaseRecord code that works generically needs to find this
        ' record's table and key column.
        m_strTableName = "tblInvoiceExpense"
        m_strPrimaryFieldName = "InvoiceExpenseId"
    End Sub

    Property InvoiceExpenseId() As Guid
        Get
            Return m_gudInvoiceExpenseId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceExpenseId = Value
        End Set
    End Property

    Property InvoiceId() As Guid
        Get
            Return m_gudInvoiceId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceId = Value
        End Set
    End Property

    Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property

    Property ExpenseId() As Guid
        Get
            Return m_gudExpenseId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseId = Value
        End Set
    End Property

    Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Property ExpenseTypeId() As Guid
        Get
            Return m_gudExpenseTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseTypeId = Value
        End Set
    End Property

    Property BillableAmount() As Decimal
        Get
            Return m_dcBillableAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcBillableAmount = Value
        End Set
    End Property

    Property TaxCode1Id() As Guid
        Get
            Return m_gudTaxCode1Id
        End Get
        Set(ByVal Value As Guid)
            m_gudTaxCode1Id = Value
        End Set
    End Property

    Property TaxCodeId() As Guid
        Get
            Return m_gudTaxCodeId
        End Get
        Set(ByVal Value As Guid)
            m_gudTaxCodeId = Value
        End Set
    End Property

    Property ActualAmount() As Decimal
        Get
            Return m_dcActualAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcActualAmount = Value
        End Set
    End Property

    Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
            m_dtCreationDate = Value
        End Set
    End Property

    Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
            m_dtModificationDate = Value
        End Set
    End Property

    Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' SetId lets the base assign a new primary key through the InvoiceExpenseId property without
    ''' knowing the key's name.
    ''' </summary>
    Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.InvoiceExpenseId = PKId
    End Sub

    ''' <summary>
    ''' With the default of False the result is a new, empty InvoiceExpense. Only with bClone set to
    ''' True does Clone fill in the new object from this one.
    ''' </summary>
    Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCopy As InvoiceExpense = New InvoiceExpense
        If bClone Then
            Me.Clone(objCopy)
        End If
        ' The copy is returned as Object, so callers must cast it back to InvoiceExpense.
        Copy = objCopy
    End Function

    ''' <summary>
    ''' The returned name, "InvoiceExpenses", ties this record to its table-level class.
    ''' </summary>
    Overrides Function GetTableLevelClassName() As String
        Return "InvoiceExpenses"
    End Function
End Class
