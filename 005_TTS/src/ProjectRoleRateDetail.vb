' Holds one line of a project role rate, mapped onto tblProjectRoleRateDetail. A line has a role,
' the number of resources filling it, a billing rate and an employee rate each with its own
' currency, start and end dates, and a Selected flag. ProjectRoleRateId links the line to its
' ProjectRoleRate header, which the ProjectRoleRate function loads through the ProjectRoleRates
' collection. As in the header class, the constructor passes table and key names to BaseRecord,
' the three overrides serve that base class, and each related object is fetched by id on demand
' and cached in a private field.
Imports System.Data.SqlClient

Public Class ProjectRoleRateDetail
    Inherits BaseRecord

    Private m_gudProjectRoleRateDetailId As Guid
    Private m_gudProjectRoleRateId As Guid
    Private m_gudProjectRoleId As Guid
    ''' <summary>
    ''' The count and the amounts default to zero. Decimal keeps rates such as 125.50 exact in base
    ''' ten.
    ''' </summary>
    Private m_intNumberOfResources As Integer = 0
    ''' <summary>
    ''' Billing and employee rates carry separate currency ids, so the two amounts on one line can
    ''' be in different currencies.
    ''' </summary>
    Private m_gudBillingRateCurrencyId As Guid
    Private m_dcBillingRate As Decimal = 0.0
    Private m_gudEmployeeRateCurrencyId As Guid
    Private m_dcEmployeeRate As Decimal = 0.0
    Private m_bSelected As Boolean = False
    ''' <summary>
    ''' Start and end dates both default to 1 January 1900 and are not checked against each other
    ''' here, so an EndDate earlier than StartDate is accepted.
    ''' </summary>
    Private m_dtStartDate As Date = #1-1-1900#
    Private m_dtEndDate As Date = #1-1-1900#
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1-1-1900#
    Private m_dtCreationDate As Date = #1-1-1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1-1-1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Per-instance caches for the lookup functions; each is filled on the first successful lookup
    ''' and is not cleared by this class.
    ''' </summary>
    Private m_objProjectRoleRate As ProjectRoleRate
    Private m_objProjectRole As ProjectRole
    Private m_objBillingRateCurrency As Currency
    Private m_objEmployeeRateCurrency As Currency
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        ' These set the inherited table and key column names. Copy builds its result through this
        ' constructor, so a new detail is tied to tblProjectRoleRateDetail before any field is
        ' copied.
        m_strTableName = "tblProjectRoleRateDetail"
        m_strPrimaryFieldName = "ProjectRoleRateDetailId"
    End Sub

#Region "Properties"
    Public Property ProjectRoleRateDetailId() As Guid
        Get
            Return m_gudProjectRoleRateDetailId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectRoleRateDetailId = value
        End Set
    End Property

    Public Property ProjectRoleRateId() As Guid
        Get
            Return m_gudProjectRoleRateId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectRoleRateId = value
        End Set
    End Property

    Public Property ProjectRoleId() As Guid
        Get
            Return m_gudProjectRoleId
        End Get
        Set(ByVal value As Guid)
            m_gudProjectRoleId = value
        End Set
    End Property

    Public Property NumberOfResources() As Integer
        Get
            Return m_intNumberOfResources
        End Get
        Set(ByVal value As Integer)
            m_intNumberOfResources = value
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

    Public Property EmployeeRateCurrencyId() As Guid
        Get
            Return m_gudEmployeeRateCurrencyId
        End Get
        Set(ByVal value As Guid)
            m_gudEmployeeRateCurrencyId = value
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

    Public Property Selected() As Boolean
        Get
            Return m_bSelected
        End Get
        Set(ByVal value As Boolean)
            m_bSelected = value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return m_dtStartDate
        End Get
        Set(ByVal value As Date)
            m_dtStartDate = value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return m_dtEndDate
        End Get
        Set(ByVal value As Date)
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

    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal value As Date)
            m_dtStatusChangeDate = value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal value As Date)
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

    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal value As Date)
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

    Public Function ProjectRoleRate() As ProjectRoleRate
        Dim objProjectRoleRates As ProjectRoleRates

        ' Loads the parent header by ProjectRoleRateId. Once it is cached, a later change to
        ' ProjectRoleRateId does not reload it, and a Nothing result is tried again on the next
        ' call.
        If m_objProjectRoleRate Is Nothing Then
            objProjectRoleRates = New ProjectRoleRates
            m_objProjectRoleRate = objProjectRoleRates.GetById(m_gudProjectRoleRateId.ToString)
        End If
        Return m_objProjectRoleRate
    End Function

    Public Function ProjectRole() As ProjectRole
        Dim objProjectRoles As ProjectRoles

        If m_objProjectRole Is Nothing Then
            objProjectRoles = New ProjectRoles
            ' ProjectRole follows the same load-once rule, keyed on ProjectRoleId.
            m_objProjectRole = objProjectRoles.GetById(m_gudProjectRoleId.ToString)
        End If
        Return m_objProjectRole
    End Function

    Public Function BillingRateCurrency() As Currency
        Dim objCurrencys As Currencys

        ' Both currency functions create their own Currencys collection and keep separate cache
        ' fields, so when both ids are equal the same currency is still fetched twice, once per
        ' function.
        If m_objBillingRateCurrency Is Nothing Then
            objCurrencys = New Currencys
            m_objBillingRateCurrency = objCurrencys.GetById(m_gudBillingRateCurrencyId.ToString)
        End If
        Return m_objBillingRateCurrency
    End Function

    Public Function EmployeeRateCurrency() As Currency
        Dim objCurrencys As Currencys

        If m_objEmployeeRateCurrency Is Nothing Then
            objCurrencys = New Currencys
            m_objEmployeeRateCurrency = objCurrencys.GetById(m_gudEmployeeRateCurrencyId.ToString)
        End If
        Return m_objEmployeeRateCurrency
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatus As ArrayList = New ArrayList
            ' Only the first status in the returned list is kept. An empty list leaves Nothing
            ' cached, so the lookup repeats on every call until a status is found.
            arrStatus = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If arrStatus.Count > 0 Then
                m_objStatus = arrStatus(0)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        Dim objEmployees As Employees

        ' CreatedBy, ModifyBy and Account repeat the load-once pattern, each with its own id and
        ' cache field.
        If m_objCreatedBy Is Nothing Then
            objEmployees = New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        Dim objEmployees As Employees

        If m_objModifyBy Is Nothing Then
            objEmployees = New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        Dim objAccounts As Accounts

        If m_objAccount Is Nothing Then
            objAccounts = New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    Public Overrides Sub SetId(ByVal PKId As Guid)
        ' Writes the key passed through the BaseRecord override into ProjectRoleRateDetailId.
        ProjectRoleRateDetailId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewProjectRoleRateDetail As New ProjectRoleRateDetail


        If bClone Then
            ' Values reach the new object only through the inherited Clone when bClone is True.
            ' With the default of False, the result is an empty detail with zero counts, zero
            ' rates and 1900 dates.
            Me.Clone(objNewProjectRoleRateDetail)
        End If
        Return objNewProjectRoleRateDetail
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        ' This plural table-level name follows the same pattern as ProjectRoleRates, which the
        ' ProjectRoleRate lookup uses.
        Return "ProjectRoleRateDetails"
    End Function

End Class
