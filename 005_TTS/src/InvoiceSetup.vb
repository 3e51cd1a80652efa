''' <summary>
''' Holds one account's invoice settings: flags for what invoice reports and descriptions show,
''' whether tax is rounded, an invoice number prefix, footer text, billing type, status and audit
''' fields. The constructor sets the table name and names AccountId as the primary field, while
''' SetId writes the given key into InvoiceSetupId. The billing type, status, creator, modifier and
''' account objects are loaded from their stored Guid fields on first call and then cached. Changing
''' an Id property after its lookup has run does not refresh the cached object. Copy returns a fresh
''' instance and only hands it to Clone when asked.
''' </summary>
Public Class InvoiceSetup
    Inherits BaseRecord

#Region " Members "
    Private m_gudInvoiceSetupId As Guid
    Private m_bShowProjectNameInInvoiceReport As Boolean = False
    Private m_bShowBillingRateInInvoiceReport As Boolean = False
    Private m_bShowEntryDateInInvoiceReport As Boolean = False
    Private m_bShowEmployeeNameInInvoiceReport As Boolean = False
    Private m_bShowWorkTypeInInvoiceDescription As Boolean = False
    Private m_bRoundOffTaxValueInInvoice As Boolean = False
    Private m_strInvoiceNoPrefix As String = ""
    Private m_gudInvoiceBillingTypeId As Guid
    Private m_strInvoiceFooter As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' These three dates start at 1 January 1900, not at Date's default minimum, until they are set
    ''' or loaded; the Guid fields start as Guid.Empty.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
#End Region

#Region " Constructor "
    Public Sub New()
        MyBase.New()
        ' Both names are set on every new instance, so a copy made through Copy also carries them;
        ' the primary field name is AccountId, not the InvoiceSetupId that SetId fills.
        m_strTableName = "tblInvoiceSetup"
        m_strPrimaryFieldName = "AccountId"
    End Sub
#End Region

#Region " Properties "

    Public Property InvoiceSetupId() As Guid
        Get
            Return m_gudInvoiceSetupId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceSetupId = Value
        End Set
    End Property


    Public Property ShowProjectNameInInvoiceReport() As Boolean
        Get
            Return m_bShowProjectNameInInvoiceReport
        End Get
        Set(ByVal Value As Boolean)
            m_bShowProjectNameInInvoiceReport = Value
        End Set
    End Property

    Public Property ShowBillingRateInInvoiceReport() As Boolean
        Get
            Return m_bShowBillingRateInInvoiceReport
        End Get
        Set(ByVal Value As Boolean)
            m_bShowBillingRateInInvoiceReport = Value
        End Set
    End Property


    Public Property ShowEntryDateInInvoiceReport() As Boolean
        Get
            Return m_bShowEntryDateInInvoiceReport
        End Get
        Set(ByVal Value As Boolean)
            m_bShowEntryDateInInvoiceReport = Value
        End Set
    End Property


    Public Property ShowEmployeeNameInInvoiceReport() As Boolean
        Get
            Return m_bShowEmployeeNameInInvoiceReport
        End Get
        Set(ByVal Value As Boolean)
            m_bShowEmployeeNameInInvoiceReport = Value
        End Set
    End Property


    Public Property ShowWorkTypeInInvoiceDescription() As Boolean
        Get
            Return m_bShowWorkTypeInInvoiceDescription
        End Get
        Set(ByVal Value As Boolean)
            m_bShowWorkTypeInInvoiceDescription = Value
        End Set
    End Property

    Public Property RoundOffTaxValueInInvoice() As Boolean
        Get
            Return m_bRoundOffTaxValueInInvoice
        End Get
        Set(ByVal Value As Boolean)
            m_bRoundOffTaxValueInInvoice = Value
        End Set
    End Property

    Public Property InvoiceNoPrefix() As String
        Get
            Return m_strInvoiceNoPrefix
        End Get
        Set(ByVal Value As String)
            m_strInvoiceNoPrefix = Value
        End Set
    End Property

    Public Property InvoiceBillingTypeId() As Guid
        Get
            Return m_gudInvoiceBillingTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceBillingTypeId = Value
        End Set
    End Property

    Public Property InvoiceFooter() As String
        Get
            Return m_strInvoiceFooter
        End Get
        Set(ByVal Value As String)
            m_strInvoiceFooter = Value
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

#Region "Lookup Properties"
    ''' <summary>
    ''' These caches stay Nothing until their lookup method is first called, and each is filled at
    ''' most once per instance unless its lookup found nothing.
    ''' </summary>
    Private m_objInvoiceBillingType As InvoiceBillingType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

#Region "Lookup Methods"
    Public Function InvoiceBillingType() As InvoiceBillingType
        ' If GetById gives back Nothing the cache stays empty, so the next call queries again and
        ' the caller receives Nothing each time.
        If m_objInvoiceBillingType Is Nothing Then
            Dim objInvoiceBillingTypes As New InvoiceBillingTypes
            ' CType throws an InvalidCastException when GetById returns an object that is not an
            ' InvoiceBillingType, so callers see an exception rather than Nothing in that case.
            m_objInvoiceBillingType = CType(objInvoiceBillingTypes.GetById(m_gudInvoiceBillingTypeId.ToString), InvoiceBillingType)
        End If
        Return m_objInvoiceBillingType
    End Function

    Public Function [Status]() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuses As New ArrayList

            ' The id is passed as a string together with the fixed arguments True, False and "",
            ' and the whole result list replaces the ArrayList created just above.
            objStatuses = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")

            ' Only the first entry of the list is kept; if the list is empty, m_objStatus stays
            ' Nothing and the lookup repeats on the next call.
            If objStatuses.Count > 0 Then
                m_objStatus = CType(objStatuses(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            ' CreatedBy and ModifyBy keep separate caches, so when both ids are the same Guid the
            ' employee is still fetched twice, once for each method.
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
            ' Uses the AccountId value, the same field the constructor names as primary, to fetch
            ' the owning account.
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

#End Region

#Region " Methods "

    Public Overrides Sub SetId(ByVal PKId As Guid)
        ' Writes the key into InvoiceSetupId through the property, so nothing is done with the
        ' PKId beyond storing it.
        Me.InvoiceSetupId = PKId
    End Sub

    ''' <summary>
    ''' Copy() with no argument returns defaults only: every flag False, prefix and footer empty,
    ''' dates at 1 January 1900; only bClone = True passes the new instance to Clone.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objInvoiceSetup As New InvoiceSetup
        If bClone = True Then
            Clone(objInvoiceSetup)
        End If
        Return objInvoiceSetup
    End Function

    ''' <summary>
    ''' Returns the name of the plural collection class, following the same pattern as the
    ''' InvoiceBillingTypes, Employees and Accounts collections used by the lookups above.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "InvoiceSetups"
    End Function


#End Region
End Class
