Imports TTSL

''' <summary>
''' Record class for one row of tblInvoice, keyed by InvoiceId. Each private field backs one
''' property. The overrides near the end supply the key setter, the copy and the table-level class
''' name that BaseRecord declares.
''' </summary>
Public Class Invoice
    Inherits BaseRecord

#Region "Invoice-declaration"

    ''' <summary>
    ''' Guid fields start as Guid.Empty. Date fields start at #1/1/1900#, the same value the
    ''' HolidayTypes query methods treat as no date filter.
    ''' </summary>
    Private m_gudInvoiceId As Guid
    ''' <summary>
    ''' InvoiceNo starts at 0 and the text fields start as empty strings rather than Nothing.
    ''' </summary>
    Private m_intInvoiceNo As Integer = 0
    Private m_strPONumber As String = ""
    Private m_dtInvoiceDate As Date = #1/1/1900#
    Private m_gudClientId As Guid
    Private m_strDescription As String = ""
    ''' <summary>
    ''' The four amounts are stored independently. Nothing here derives GrandTotal from SubTotal,
    ''' Tax1 and Tax2, so setting one leaves the others unchanged.
    ''' </summary>
    Private m_dcSubTotal As Decimal = 0
    Private m_dcTax1 As Decimal = 0
    Private m_dcTax2 As Decimal = 0
    Private m_dcGrandTotal As Decimal = 0
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    Private m_gudCurrencyId As Guid
    Private m_gudProjectId As Guid
    Private m_gudTaskId As Guid

#End Region

#Region "Invoice-function region"

    ''' <summary>
    ''' Table and key column names are assigned after MyBase.New returns, so they hold these values
    ''' once construction ends, whatever the base constructor set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.m_strTableName = "tblInvoice"
        Me.m_strPrimaryFieldName = "InvoiceId"
    End Sub

    Public Property InvoiceId() As Guid
        Get
            InvoiceId = m_gudInvoiceId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceId = Value
        End Set
    End Property

#End Region

#Region "Invoice-property region"

    ''' <summary>
    ''' ProjectId and TaskId are plain Guid slots. Nothing here checks that they point to existing
    ''' rows.
    ''' </summary>
    Public Property ProjectId() As Guid
        Get
            ProjectId = m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property

    Public Property TaskId() As Guid
        Get
            TaskId = m_gudTaskId
        End Get
        Set(ByVal Value As Guid)
            m_gudTaskId = Value
        End Set
    End Property

    Public Property InvoiceDate() As Date
        Get
            InvoiceDate = m_dtInvoiceDate
        End Get
        Set(ByVal Value As Date)
            m_dtInvoiceDate = Value
        End Set
    End Property

    Public Property GrandTotal() As Decimal
        Get
            GrandTotal = m_dcGrandTotal
        End Get
        Set(ByVal Value As Decimal)
            m_dcGrandTotal = Value
        End Set
    End Property

    Public Property Tax2() As Decimal
        Get
            Tax2 = m_dcTax2
        End Get
        Set(ByVal Value As Decimal)
            m_dcTax2 = Value
        End Set
    End Property

    Public Property Tax1() As Decimal
        Get
            Tax1 = m_dcTax1
        End Get
        Set(ByVal Value As Decimal)
            m_dcTax1 = Value
        End Set
    End Property

    Public Property SubTotal() As Decimal
        Get
            SubTotal = m_dcSubTotal
        End Get
        Set(ByVal Value As Decimal)
            m_dcSubTotal = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property ClientId() As Guid
        Get
            ClientId = m_gudClientId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientId = Value
        End Set
    End Property

    Public Property PONumber() As String
        Get
            PONumber = m_strPONumber
        End Get
        Set(ByVal Value As String)
            m_strPONumber = Value
        End Set
    End Property

    Public Property InvoiceNo() As Integer
        Get
            InvoiceNo = m_intInvoiceNo
        End Get
        Set(ByVal Value As Integer)
            m_intInvoiceNo = Value
        End Set
    End Property

    ''' <summary>
    ''' StatusId and StatusChangeDate are set separately, so changing the status does not update the
    ''' date.
    ''' </summary>
    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As Date
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The creation and modification fields are plain storage; no setter fills them in
    ''' automatically.
    ''' </summary>
    Public Property CreationDate() As Date
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As Date
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    ''' <summary>
    ''' Routes a Guid key to InvoiceId, the column named in m_strPrimaryFieldName.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.InvoiceId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new Invoice. The inherited Clone is applied to it only when bClone is True;
    ''' otherwise the result holds just the field defaults above.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim o As New Invoice
        If bClone = True Then
            Clone(o)
        End If
        Return o
    End Function

    Public Property CurrencyId() As Guid
        Get
            CurrencyId = m_gudCurrencyId
        End Get
        Set(ByVal Value As Guid)
            m_gudCurrencyId = Value
        End Set
    End Property

#End Region

#Region "Invoice-exist-function"

    ''' <summary>
    ''' Returns the fixed name "Invoices", matching the plural naming that HolidayTypes uses for
    ''' HolidayType records.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "Invoices"
    End Function

#End Region

End Class
