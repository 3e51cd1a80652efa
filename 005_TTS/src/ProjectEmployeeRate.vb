''' <summary>
''' Two record classes map rows of tblProjectEmployeeRate and tblProjectEmployeeRateDetail onto
''' typed properties, with the shared plumbing coming from BaseRecord. Each keeps foreign keys as
''' Guid fields. The related objects are loaded only on the first call to the matching function,
''' through a collection class's GetById or Utilities.GetStatus, and are then cached in a private
''' field. A detail row points to its header through ProjectEmployeeRateId, and
''' ProjectEmployeeRateDetail.ProjectEmployeeRate() loads that header the same lazy way. Setting an
''' id property later does not clear an object already cached from the old id.
''' </summary>
Public Class ProjectEmployeeRate
    Inherits BaseRecord

#Region " Class Member Declarations "
    Private m_gudProjectEmployeeRateId As Guid
    Private m_gudWorkTypeId, m_gudProjectId, m_gudStatusId As Guid
    ''' <summary>
    ''' Dates start at 1 January 1900 rather than DateTime's own default, so any date never assigned
    ''' reads back as 1900-01-01.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = New DateTime(1900, 1, 1)
    Private m_dtCreationDate As DateTime = New DateTime(1900, 1, 1)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = New DateTime(1900, 1, 1)
    Private m_gudModifyById, m_gudAccountId As Guid

    ''' <summary>
    ''' These caches stay Nothing until the matching function below first runs, and they are filled
    ''' only from the Guid fields above.
    ''' </summary>
    Private m_objWorkType As WorkingType
    Private m_objProject As Project
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

    ''' <summary>
    ''' The inherited table-name and primary-field-name fields are filled here, so every new
    ''' instance already names its table and key column.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.m_strTableName = "tblProjectEmployeeRate"
        Me.m_strPrimaryFieldName = "ProjectEmployeeRateId"
    End Sub

#Region "Generated Properties"


    Public Property ProjectEmployeeRateId() As Guid
        Get
            Return m_gudProjectEmployeeRateId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectEmployeeRateId = value
        End Set
    End Property


    Public Property WorkTypeId() As Guid
        Get
            Return m_gudWorkTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudWorkTypeId = value
        End Set
    End Property


    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectId = value
        End Set
    End Property


    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal value As Guid)
            m_gudStatusId = value
        End Set
    End Property


    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property


    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtCreationDate = value
        End Set
    End Property


    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal value As Guid)
            m_gudCreatedById = value
        End Set
    End Property


    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtModificationDate = value
        End Set
    End Property


    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal value As Guid)
            m_gudModifyById = value
        End Set
    End Property


    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property

#End Region
#Region "Generated Functions"

    ''' <summary>
    ''' The collection is queried by the Guid's string form only while the cache is Nothing. If
    ''' GetById returns Nothing, the cache stays empty and each later call queries again. Once an
    ''' object is cached, the same instance is returned without checking m_gudWorkTypeId again.
    ''' </summary>
    Public Function WorkType() As WorkingType
        If m_objWorkType Is Nothing Then
            Dim objWorkTypes As New WorkingTypes
            m_objWorkType = objWorkTypes.GetById(m_gudWorkTypeId.ToString())
        End If
        Return (m_objWorkType)
    End Function


    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim objProjects As New Projects
            m_objProject = objProjects.GetById(m_gudProjectId.ToString())
        End If
        Return (m_objProject)
    End Function


    ''' <summary>
    ''' Status is looked up differently from the other relations: Utilities.GetStatus returns an
    ''' ArrayList, and only its first element is kept.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim alStatuss As New ArrayList
            alStatuss = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            ' An empty list leaves m_objStatus as Nothing, so the function returns Nothing and the
            ' lookup is repeated on the next call.
            If (alStatuss.Count > 0) Then m_objStatus = alStatuss(0)
        End If
        Return (m_objStatus)
    End Function


    ''' <summary>
    ''' CreatedBy and ModifyBy each have their own cache, so when both ids are the same employee,
    ''' two separate loads are made and two distinct objects are held.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString())
        End If
        Return (m_objCreatedBy)
    End Function


    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString())
        End If
        Return (m_objModifyBy)
    End Function


    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        Return (m_objAccount)
    End Function

#End Region
#Region "Utilities Functions"
    ''' <summary>
    ''' The given key is routed through the ProjectEmployeeRateId property, so this override is the
    ''' way the primary key gets assigned.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.ProjectEmployeeRateId = PKId
    End Sub

    ''' <summary>
    ''' With the default bClone = False, a blank ProjectEmployeeRate with the constructor's table
    ''' settings is returned and no values are copied. Only bClone = True passes the new object to
    ''' the inherited Clone to fill it.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNew As New ProjectEmployeeRate
        If bClone Then
            Clone(objNew)
        End If
        Return (objNew)
    End Function

    ''' <summary>
    ''' The returned name matches the ProjectEmployeeRates collection class that
    ''' ProjectEmployeeRateDetail uses to load its header.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return ("ProjectEmployeeRates")
    End Function
#End Region

End Class


''' <summary>
''' One detail row under a ProjectEmployeeRate header: a billing rate and an employee rate, each
''' with its own currency id, for one employee on one project between StartDate and EndDate. It has
''' the same audit and status fields and the same lazy-loading pattern as the header.
''' </summary>
Public Class ProjectEmployeeRateDetail
    Inherits BaseRecord

#Region " Class Member Declarations "
    Private m_gudProjectEmployeeRateDetailId, m_gudProjectEmployeeRateId, m_gudBillingRateCurrencyId As Guid
    ''' <summary>
    ''' Both rates are Decimal and start at 0 until assigned. The class itself never compares them
    ''' or converts between their currencies.
    ''' </summary>
    Private m_dcBillingRate, m_dcEmployeeRate As Decimal
    Private m_gudProjectId, m_gudEmployeeId As Guid
    ''' <summary>
    ''' StartDate and EndDate both default to 1900-01-01, so a new detail whose dates were never set
    ''' has a zero-length range on that day. No code here checks that EndDate is not before
    ''' StartDate.
    ''' </summary>
    Private m_dtStartDate As DateTime = New DateTime(1900, 1, 1)
    Private m_dtEndDate As DateTime = New DateTime(1900, 1, 1)
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As DateTime = New DateTime(1900, 1, 1)
    Private m_dtCreationDate As DateTime = New DateTime(1900, 1, 1)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = New DateTime(1900, 1, 1)
    Private m_gudModifyById, m_gudAccountId As Guid
    ''' <summary>
    ''' Selected has no matching lookup or key in this class. It is a plain flag that starts False.
    ''' </summary>
    Private m_bSelected As Boolean = False
    Private m_gudEmployeeRateCurrencyId As Guid

    ''' <summary>
    ''' Each Guid relation above, including both currency ids, has its own cache field here, filled
    ''' on first use by the function of the same name.
    ''' </summary>
    Private m_objProjectEmployeeRate As ProjectEmployeeRate
    Private m_objBillingRateCurrency As Currency
    Private m_objProject As Project
    Private m_objEmployee As Employee
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    Private m_objEmployeeRateCurrency As Currency
#End Region

    Public Sub New()
        MyBase.New()

        Me.m_strTableName = "tblProjectEmployeeRateDetail"
        Me.m_strPrimaryFieldName = "ProjectEmployeeRateDetailId"
    End Sub

#Region "Generated Properties"
    Public Property ProjectEmployeeRateDetailId() As Guid
        Get
            Return m_gudProjectEmployeeRateDetailId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectEmployeeRateDetailId = value
        End Set
    End Property

    Public Property ProjectEmployeeRateId() As Guid
        Get
            Return m_gudProjectEmployeeRateId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectEmployeeRateId = value
        End Set
    End Property

    Public Property BillingRateCurrencyId() As Guid
        Get
            Return m_gudBillingRateCurrencyId
        End Get
        Set(ByVal value As Guid)
            m_gudBillingRateCurrencyId = value
        End Set
    End Property


    Public Property BillingRate() As Decimal
        Get
            Return m_dcBillingRate
        End Get
        Set(ByVal value As Decimal)
            m_dcBillingRate = value
        End Set
    End Property


    Public Property EmployeeRate() As Decimal
        Get
            Return m_dcEmployeeRate
        End Get
        Set(ByVal value As Decimal)
            m_dcEmployeeRate = value
        End Set
    End Property


    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectId = value
        End Set
    End Property


    Public Property EmployeeId() As Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(ByVal value As Guid)
            m_gudEmployeeId = value
        End Set
    End Property


    Public Property StartDate() As DateTime
        Get
            Return m_dtStartDate
        End Get
        Set(ByVal value As DateTime)
            m_dtStartDate = value
        End Set
    End Property


    Public Property EndDate() As DateTime
        Get
            Return m_dtEndDate
        End Get
        Set(ByVal value As DateTime)
            m_dtEndDate = value
        End Set
    End Property


    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal value As Guid)
            m_gudStatusId = value
        End Set
    End Property


    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property


    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtCreationDate = value
        End Set
    End Property


    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal value As Guid)
            m_gudCreatedById = value
        End Set
    End Property


    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal value As DateTime)
            m_dtModificationDate = value
        End Set
    End Property


    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal value As Guid)
            m_gudModifyById = value
        End Set
    End Property


    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return m_bSelected
        End Get
        Set(ByVal value As Boolean)
            m_bSelected = value
        End Set
    End Property

    Public Property EmployeeRateCurrencyId() As Guid
        Get
            Return m_gudEmployeeRateCurrencyId
        End Get
        Set(ByVal value As Guid)
            m_gudEmployeeRateCurrencyId = value
        End Set
    End Property
#End Region

#Region "Generated Functions"

    ''' <summary>
    ''' The header is found through the ProjectEmployeeRates collection using
    ''' m_gudProjectEmployeeRateId. A header object loaded this way is separate from any
    ''' ProjectEmployeeRate instance the caller already holds.
    ''' </summary>
    Public Function ProjectEmployeeRate() As ProjectEmployeeRate
        If m_objProjectEmployeeRate Is Nothing Then
            Dim objProjectEmployeeRates As New ProjectEmployeeRates
            m_objProjectEmployeeRate = objProjectEmployeeRates.GetById(m_gudProjectEmployeeRateId.ToString())
        End If
        Return (m_objProjectEmployeeRate)
    End Function

    ''' <summary>
    ''' BillingRateCurrency and EmployeeRateCurrency read different id fields into different caches,
    ''' so the two rates can be in different currencies. Equal ids still cause two loads.
    ''' </summary>
    Public Function BillingRateCurrency() As Currency
        If m_objBillingRateCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objBillingRateCurrency = objCurrencys.GetById(m_gudBillingRateCurrencyId.ToString())
        End If
        Return (m_objBillingRateCurrency)
    End Function

    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim objProjects As New Projects
            m_objProject = objProjects.GetById(m_gudProjectId.ToString())
        End If
        Return (m_objProject)
    End Function


    ''' <summary>
    ''' The employee for the rate comes from m_gudEmployeeId, which is separate from the audit ids
    ''' read by CreatedBy and ModifyBy.
    ''' </summary>
    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim objEmployees As New Employees
            m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString())
        End If
        Return (m_objEmployee)
    End Function


    ''' <summary>
    ''' As in the header class, only the first status GetStatus returns is kept. An empty result
    ''' leaves m_objStatus as Nothing and the lookup runs again on the next call.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim alStatuss As New ArrayList
            alStatuss = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If (alStatuss.Count > 0) Then m_objStatus = alStatuss(0)
        End If
        Return (m_objStatus)
    End Function


    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString())
        End If
        Return (m_objCreatedBy)
    End Function


    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString())
        End If
        Return (m_objModifyBy)
    End Function


    ''' <summary>
    ''' The account is resolved from this row's own AccountId, not through the header's AccountId,
    ''' so the two can point at different accounts.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        Return (m_objAccount)
    End Function

    Public Function EmployeeRateCurrency() As Currency
        If m_objEmployeeRateCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objEmployeeRateCurrency = objCurrencys.GetById(m_gudEmployeeRateCurrencyId.ToString())
        End If
        Return (m_objEmployeeRateCurrency)
    End Function

#End Region
#Region "Utilities Functions"
    ''' <summary>
    ''' The given key goes into ProjectEmployeeRateDetailId, this class's primary key, and not into
    ''' ProjectEmployeeRateId, which links the detail to its header.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.ProjectEmployeeRateDetailId = PKId
    End Sub

    ''' <summary>
    ''' Without bClone the result is an empty ProjectEmployeeRateDetail with default rates of 0 and
    ''' 1900 dates. Values are copied across only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNew As New ProjectEmployeeRateDetail
        If bClone Then
            Clone(objNew)
        End If
        Return (objNew)
    End Function

    ''' <summary>
    ''' The name returned here is the collection class for detail rows, the counterpart of
    ''' "ProjectEmployeeRates" in the header class.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return ("ProjectEmployeeRateDetails")
    End Function
#End Region
End Class
