''' <summary>
''' Holds the stored fields of one invoice timesheet row: dates, hours, rates, amounts, a
''' description and Guid links such as employee, project, task, invoice, status, account and two tax
''' codes, each kept in a private field behind a plain property. The constructor gives the inherited
''' fields the table name and the primary key field name, and SetId writes the key into
''' InvoiceTimesheetId. Copy always builds a fresh instance and calls Clone into it only when asked
''' to. GetTableLevelClassName supplies a fixed plural name for the record type.
''' </summary>
Public Class InvoiceTimesheet
    Inherits BaseRecord

    ''' <summary>
    ''' Decimal amounts, hours and rates start at zero and the description at an empty string, so a
    ''' new instance has no Nothing in these fields.
    ''' </summary>
    Private m_dcTotalAmount As Decimal = 0
    ''' <summary>
    ''' Two separate tax code Guids are kept: TaxCodeId reads and writes this field, and TaxCodeId1
    ''' the next one.
    ''' </summary>
    Private m_GudTaxCodeId As Guid
    Private m_gudTaxCodeId1 As Guid
    Private m_dcActualHours As Decimal = 0
    Private m_dcBillHours As Decimal = 0
    Private m_dcBillingRate As Decimal = 0
    Private m_dcActualBillingRate As Decimal = 0
    Private m_strDescription As String = ""
    Private m_gudTaskId As Guid
    Private m_gudProjectId As Guid
    ''' <summary>
    ''' Every date field starts at #01/01/1900# instead of Date.MinValue, so a new or uncloned
    ''' instance reports that date until a value is assigned.
    ''' </summary>
    Private m_dtTimesheetDate As Date = #01/01/1900#
    Private m_gudInvoiceId As Guid
    ''' <summary>
    ''' Key of the record. SetId writes it, and the constructor names InvoiceTimesheetId as the
    ''' primary field for the base class.
    ''' </summary>
    Private m_gudInvoiceTimesheetId As Guid
    Private m_gudStatusId As Guid
    Private m_gudEmployeeId As Guid
    Private m_dtStatusChangeDate As Date = #01/01/1900#
    Private m_dtCreationDate As Date = #01/01/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #01/01/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    Public Sub New()
        MyBase.New()
        ' Set after MyBase.New, so these values replace whatever the base constructor left in the
        ' inherited fields. The table name "tblInvoiceTimesheet" differs from the
        ' "InvoiceTimesheets" returned by GetTableLevelClassName.
        Me.m_strTableName = "tblInvoiceTimesheet"
        Me.m_strPrimaryFieldName = "InvoiceTimesheetId"
    End Sub


    ''' <summary>
    ''' Like every property in this class, the setter stores the value as given, with no range or
    ''' empty checks, so callers must validate hours, rates and dates themselves.
    ''' </summary>
    Public Property TimesheetDate() As Date
        Get
            Return Me.m_dtTimesheetDate
        End Get
        Set(value As Date)
            Me.m_dtTimesheetDate = value
        End Set
    End Property


    Public Property EmployeeId() As Guid
        Get
            Return Me.m_gudEmployeeId
        End Get
        Set(value As Guid)
            Me.m_gudEmployeeId = value
        End Set
    End Property


    Public Property InvoiceTimesheetId() As Guid
        Get
            Return Me.m_gudInvoiceTimesheetId
        End Get
        Set(value As Guid)
            Me.m_gudInvoiceTimesheetId = value
        End Set
    End Property


    Public Property InvoiceId() As Guid
        Get
            Return Me.m_gudInvoiceId
        End Get
        Set(value As Guid)
            Me.m_gudInvoiceId = value
        End Set
    End Property


    Public Property ProjectId() As Guid
        Get
            Return Me.m_gudProjectId
        End Get
        Set(value As Guid)
            Me.m_gudProjectId = value
        End Set
    End Property


    Public Property TaskId() As Guid
        Get
            Return Me.m_gudTaskId
        End Get
        Set(value As Guid)
            Me.m_gudTaskId = value
        End Set
    End Property


    Public Property Description() As String
        Get
            Return Me.m_strDescription
        End Get
        Set(value As String)
            Me.m_strDescription = value
        End Set
    End Property


    Public Property ActualBillingRate() As Decimal
        Get
            Return Me.m_dcActualBillingRate
        End Get
        Set(value As Decimal)
            Me.m_dcActualBillingRate = value
        End Set
    End Property


    Public Property BillingRate() As Decimal
        Get
            Return Me.m_dcBillingRate
        End Get
        Set(value As Decimal)
            Me.m_dcBillingRate = value
        End Set
    End Property


    Public Property BillHours() As Decimal
        Get
            Return Me.m_dcBillHours
        End Get
        Set(value As Decimal)
            Me.m_dcBillHours = value
        End Set
    End Property


    Public Property ActualHours() As Decimal
        Get
            Return Me.m_dcActualHours
        End Get
        Set(value As Decimal)
            Me.m_dcActualHours = value
        End Set
    End Property


    Public Property TaxCodeId1() As Guid
        Get
            Return Me.m_gudTaxCodeId1
        End Get
        Set(value As Guid)
            Me.m_gudTaxCodeId1 = value
        End Set
    End Property


    Public Property TaxCodeId() As Guid
        Get
            Return Me.m_GudTaxCodeId
        End Get
        Set(value As Guid)
            Me.m_GudTaxCodeId = value
        End Set
    End Property


    Public Property TotalAmount() As Decimal
        Get
            Return Me.m_dcTotalAmount
        End Get
        Set(value As Decimal)
            Me.m_dcTotalAmount = value
        End Set
    End Property


    Public Property StatusId() As Guid
        Get
            Return Me.m_gudStatusId
        End Get
        Set(value As Guid)
            Me.m_gudStatusId = value
        End Set
    End Property


    Public Property StatusChangeDate() As Date
        Get
            Return Me.m_dtStatusChangeDate
        End Get
        Set(value As Date)
            Me.m_dtStatusChangeDate = value
        End Set
    End Property


    Public Property CreationDate() As Date
        Get
            Return Me.m_dtCreationDate
        End Get
        Set(value As Date)
            Me.m_dtCreationDate = value
        End Set
    End Property


    Public Property CreatedById() As Guid
        Get
            Return Me.m_gudCreatedById
        End Get
        Set(value As Guid)
            Me.m_gudCreatedById = value
        End Set
    End Property


    Public Property ModificationDate() As Date
        Get
            Return Me.m_dtModificationDate
        End Get
        Set(value As Date)
            Me.m_dtModificationDate = value
        End Set
    End Property


    Public Property ModifyById() As Guid
        Get
            Return Me.m_gudModifyById
        End Get
        Set(value As Guid)
            Me.m_gudModifyById = value
        End Set
    End Property


    Public Property AccountId() As Guid
        Get
            Return Me.m_gudAccountId
        End Get
        Set(value As Guid)
            Me.m_gudAccountId = value
        End Set
    End Property

    ''' <summary>
    ''' Lets code that knows only the base type assign a new key. The value passes through the
    ''' InvoiceTimesheetId property into m_gudInvoiceTimesheetId.
    ''' </summary>
    Public Overrides Sub SetId(PKId As Guid)
        Me.InvoiceTimesheetId = PKId
    End Sub

    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        ''' <summary>
        ''' Returns an object which is a copy of the current instance of 
        ''' the InvoiceTimesheet
        ''' </summary>
        ''' <remarks></remarks>

        Dim tmpInvoiceTimesheet As InvoiceTimesheet = New InvoiceTimesheet

        ' With bClone False the caller gets an instance holding only constructor defaults: zero
        ' amounts, an empty description, 1900 dates and empty Guids. None of the current values
        ' are carried over. Only with bClone True is Clone called, with the new instance as its
        ' argument.
        If bClone Then
            Me.Clone(tmpInvoiceTimesheet)
        End If

        Return tmpInvoiceTimesheet

    End Function

    ''' <summary>
    ''' Returns a constant, so every instance gives the same name whatever its field values.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        ''' <summary>
        ''' Returns the generic name for this record type...
        ''' </summary>
        ''' <remarks></remarks>

        Return "InvoiceTimesheets"

    End Function

End Class
