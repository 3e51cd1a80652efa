' Holds one row of tblInvoiceReceivable as a BaseRecord subclass. The constructor gives the base
' record its table and key column names, and plain properties store the row's IDs, amounts,
' payment flag and audit dates. The Invoice, Status, CreatedBy, ModifyBy and Account functions
' turn the stored IDs into related objects on first call and cache them in private fields. SetId,
' Copy and GetTableLevelClassName override BaseRecord members for assigning the key, creating a
' new instance and naming the collection class.
Imports TTS
Namespace Global.TTS
Public Class InvoiceReceivable
    Inherits BaseRecord
#Region "Member Variables"
    Private m_gudInvoiceReceivableId As Guid
    Private m_gudInvoiceId As Guid
    ''' <summary>
    ''' The three amounts start at zero and their setters store any value given, so nothing here
    ''' keeps BalanceAmount equal to TotalAmount minus ReceiveAmount; callers must set all three
    ''' themselves.
    ''' </summary>
    Private m_dcTotalAmount As Decimal = 0
    Private m_dcReceiveAmount As Decimal = 0
    Private m_dcBalanceAmount As Decimal = 0
    Private m_bPaymentRecevied As Boolean = False
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Until a value is assigned, each of the three dates holds #1/1/1900# rather than
    ''' Date.MinValue.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Cache fields for the lookup functions below. They are never cleared, so changing InvoiceId,
    ''' StatusId or another ID after a lookup still returns the object loaded for the old ID.
    ''' </summary>
    Private m_objInvoice As Invoice
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

#Region "Constructors and Initializers"
    Public Sub New()
        MyBase.New()
        ' Both names are set before any other use of the instance, so the base record always has
        ' them.
        m_strTableName = "tblInvoiceReceivable"
        m_strPrimaryFieldName = "InvoiceReceivableId"
    End Sub
#End Region

#Region "Public Properties"
    Public Property InvoiceReceivableId() As Guid
        Get
            Return m_gudInvoiceReceivableId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceReceivableId = Value
        End Set
    End Property

    Public Property InvoiceId() As Guid
        Get
            Return m_gudInvoiceId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceId = Value
        End Set
    End Property

    Public Property TotalAmount() As Decimal
        Get
            Return m_dcTotalAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcTotalAmount = Value
        End Set
    End Property

    Public Property ReceiveAmount() As Decimal
        Get
            Return m_dcReceiveAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcReceiveAmount = Value
        End Set
    End Property

    Public Property BalanceAmount() As Decimal
        Get
            Return m_dcBalanceAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcBalanceAmount = Value
        End Set
    End Property

    Public Property PaymentRecevied() As Boolean
        Get
            Return m_bPaymentRecevied
        End Get
        Set(ByVal Value As Boolean)
            m_bPaymentRecevied = Value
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

    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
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

    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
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

#End Region
    Public Function Invoice() As Invoice
        If m_objInvoice Is Nothing Then
            Dim objInvoices As New Invoices()
            ' The Guid is passed in its string form. If GetById returns Nothing, the field stays
            ' Nothing and the next call queries again.
            m_objInvoice = objInvoices.GetById(m_gudInvoiceId.ToString)
        End If
        Return m_objInvoice
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuses As ArrayList
            objStatuses = New ArrayList
            ' The list assigned on the line above is replaced at once by this result. Only the
            ' first entry is kept; an empty list leaves m_objStatus as Nothing, so Status returns
            ' Nothing and retries on the next call.
            objStatuses = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatuses.Count > 0 Then
                m_objStatus = objStatuses.Item(0)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees()
            ' CreatedBy and ModifyBy keep separate caches, so when both IDs are the same employee,
            ' that employee is fetched once for each function.
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees()
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts()
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    Public Overrides Sub SetId(PKId As Guid)
        ' Assigns the key through the property, which writes m_gudInvoiceReceivableId.
        InvoiceReceivableId = PKId
    End Sub

    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        ' With bClone False, the result is a blank record holding only the constructor's table and
        ' key names and the field defaults. Clone is called on it only when bClone is True.
        Dim objNew As New InvoiceReceivable()
        If bClone Then
            Clone(objNew)
        End If
        Return objNew
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        ' A string literal, so it has to be edited by hand if the collection class is renamed.
        Return "InvoiceReceivables"
    End Function

End Class
End Namespace
