' Holds one row of general preference settings for an account, mapped to tblGeneralPreferences
' with AccountId as the primary field name. Plain properties carry the column values, and each
' foreign-key Guid has a matching lookup function that fetches the related object on first call
' and caches it in a private field. Copy creates a fresh instance and passes it to the base Clone
' only when asked, while SetId writes a given key into GeneralPreferencesId. The lookups read only
' the stored Guid fields, so the ids must be set before the related objects are first requested.
Option Explicit On
#Region "GeneralPreferences"
Public Class GeneralPreferences
    Inherits BaseRecord
#Region " Constructors "
    Public Sub New()
        ' The base constructor runs first, so these two assignments to the inherited fields are
        ' the last word on the table and key names for every new instance.
        MyBase.New()
        'Initialize Properties
        m_strTableName = "tblGeneralPreferences"
        ' The primary field name is AccountId rather than GeneralPreferencesId, so base logic that
        ' uses m_strPrimaryFieldName works with the account column, while SetId below still writes
        ' GeneralPreferencesId.
        m_strPrimaryFieldName = "AccountId"
    End Sub 'New
#End Region

#Region "Properties"

    'gudGeneralPreferencesId
    Private m_gudGeneralPreferencesId As Guid
    Public Property GeneralPreferencesId() As Guid
        Get
            Return m_gudGeneralPreferencesId
        End Get
        Set(value As Guid)
            m_gudGeneralPreferencesId = value
        End Set
    End Property

    'EnablePasswordComplexity
    Private m_bEnablePasswordComplexity As Boolean = False
    Public Property EnablePasswordComplexity() As Boolean
        Get
            Return m_bEnablePasswordComplexity
        End Get
        Set(value As Boolean)
            m_bEnablePasswordComplexity = value
        End Set
    End Property
    'Logo
    Private m_Logo() As Byte
    ''' <summary>
    ''' The getter and setter pass the same array reference through, so editing the returned array
    ''' edits this record's logo; it is Nothing until assigned.
    ''' </summary>
    Public Property Logo() As Byte()
        Get
            Return m_Logo
        End Get
        Set(value As Byte())
            m_Logo = value
        End Set
    End Property

    'LockSubmittedRecords
    Private m_bLockSubmittedRecords As Boolean = False
    Public Property LockSubmittedRecords() As Boolean
        Get
            Return m_bLockSubmittedRecords
        End Get
        Set(value As Boolean)
            m_bLockSubmittedRecords = value
        End Set
    End Property

    'LockInApprovalApprovedRecords
    Private m_bLockInApprovalApprovedRecords As Boolean = False
    Public Property LockInApprovalApprovedRecords() As Boolean
        Get
            Return m_bLockInApprovalApprovedRecords
        End Get
        Set(value As Boolean)
            m_bLockInApprovalApprovedRecords = value
        End Set
    End Property

    'UseElectronicSignature
    Private m_bUseElectronicSignature As Boolean = False
    Public Property UseElectronicSignature() As Boolean
        Get
            Return m_bUseElectronicSignature
        End Get
        Set(value As Boolean)
            m_bUseElectronicSignature = value
        End Set
    End Property

    'ShowAdditionalDepartmentInformationInEmployee
    Private m_bShowAdditionalDepartmentInformationInEmployee As Boolean = False
    Public Property ShowAdditionalDepartmentInformationInEmployee() As Boolean
        Get
            Return m_bShowAdditionalDepartmentInformationInEmployee
        End Get
        Set(value As Boolean)
            m_bShowAdditionalDepartmentInformationInEmployee = value
        End Set
    End Property

    'ShowEmployeeNameWithCode
    Private m_bShowEmployeeNameWithCode As Boolean = False
    Public Property ShowEmployeeNameWithCode() As Boolean
        Get
            Return m_bShowEmployeeNameWithCode
        End Get
        Set(value As Boolean)
            m_bShowEmployeeNameWithCode = value
        End Set
    End Property

    'ShowDisableEmployeesInReport
    Private m_bShowDisableEmployeesInReport As Boolean = False
    Public Property ShowDisableEmployeesInReport() As Boolean
        Get
            Return m_bShowDisableEmployeesInReport
        End Get
        Set(value As Boolean)
            m_bShowDisableEmployeesInReport = value
        End Set
    End Property

    'PasswordExpiryPeriod
    Private m_intPasswordExpiryPeriod As Integer = 0
    ''' <summary>
    ''' Starts at 0 until assigned; the setter stores any integer as given, negatives included.
    ''' </summary>
    Public Property PasswordExpiryPeriod() As Integer
        Get
            Return m_intPasswordExpiryPeriod
        End Get
        Set(value As Integer)
            m_intPasswordExpiryPeriod = value
        End Set
    End Property

    'ScheduledEmailSentTime
    Private m_ScheduledEmailSentTime As TimeSpan
    ''' <summary>
    ''' Left unassigned, this holds the TimeSpan default of zero length, i.e. midnight when read as
    ''' a time of day.
    ''' </summary>
    Public Property ScheduledEmailSentTime() As TimeSpan
        Get
            Return m_ScheduledEmailSentTime
        End Get
        Set(value As TimeSpan)
            m_ScheduledEmailSentTime = value
        End Set
    End Property

    'SessionTimeOut
    Private m_intSessionTimeOut As Integer = 0
    Public Property SessionTimeOut() As Integer
        Get
            Return m_intSessionTimeOut
        End Get
        Set(value As Integer)
            m_intSessionTimeOut = value
        End Set
    End Property

    'PageSize
    Private m_gudPageSizeId As Guid
    ''' <summary>
    ''' PageSize() caches its object on first call, so changing this id afterwards does not change
    ''' what PageSize() returns on this instance.
    ''' </summary>
    Public Property PageSizeId() As Guid
        Get
            Return m_gudPageSizeId
        End Get
        Set(value As Guid)
            m_gudPageSizeId = value
        End Set
    End Property

    'CurrencySymbolId
    Private m_gudCurrencySymbol As Guid
    ''' <summary>
    ''' Despite its name this holds a Guid id, not a symbol; the Currency object itself comes from
    ''' CurrencySymb().
    ''' </summary>
    Public Property CurrencySymbol() As Guid
        Get
            Return m_gudCurrencySymbol
        End Get
        Set(value As Guid)
            m_gudCurrencySymbol = value
        End Set
    End Property

    'FromEmailAddress
    Private m_strFromEmailAddress As String = ""
    Public Property FromEmailAddress() As String
        Get
            Return m_strFromEmailAddress
        End Get
        Set(value As String)
            m_strFromEmailAddress = value
        End Set
    End Property

    'Standard and Format
    Private m_gudStandardandFormatId As Guid
    ''' <summary>
    ''' Same caching rule as PageSizeId: StandardandFormat() keeps the first object it finds, so
    ''' reassigning this later has no effect on that result.
    ''' </summary>
    Public Property StandardandFormatId() As Guid
        Get
            Return m_gudStandardandFormatId
        End Get
        Set(value As Guid)
            m_gudStandardandFormatId = value
        End Set
    End Property

    'ShowCompanyOwnLogo
    Private m_bShowCompanyOwnLogo As Boolean = False
    Public Property ShowCompanyOwnLogo() As Boolean
        Get
            Return m_bShowCompanyOwnLogo
        End Get
        Set(value As Boolean)
            m_bShowCompanyOwnLogo = value
        End Set
    End Property

    'Status
    Private m_gudStatusId As Guid
    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property

    ' dtStatusChangeDate
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    ''' <summary>
    ''' This date and the creation and modification dates start from a fixed literal rather than
    ''' Date.MinValue, so code that treats a date as unset should compare against that literal.
    ''' </summary>
    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(value As Date)
            m_dtStatusChangeDate = value
        End Set
    End Property

    'GeneralPreferencesCreationDate
    Private m_dtCreationDate As Date = #1/1/1900#
    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(value As Date)
            m_dtCreationDate = value
        End Set
    End Property

    'CreatedById
    Private m_gudCreatedById As Guid
    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(value As Guid)
            m_gudCreatedById = value
        End Set
    End Property

    'dtModificationDate
    Private m_dtModificationDate As Date = #1/1/1900#
    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(value As Date)
            m_dtModificationDate = value
        End Set
    End Property

    'ModifyById
    Private m_gudModifyById As Guid
    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(value As Guid)
            m_gudModifyById = value
        End Set
    End Property

    'gudAccountId
    Private m_gudAccountId As Guid
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(value As Guid)
            m_gudAccountId = value
        End Set
    End Property

#End Region

#Region "methods"
    ''' <summary>
    ''' Always returns a new GeneralPreferences built by the constructor; with bClone False it
    ''' carries only defaults and the table and key names, with bClone True the new object is first
    ''' passed to the base Clone. The return type is Object, so callers must cast.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objGeneralPreferences As GeneralPreferences = New GeneralPreferences
        If bClone Then
            Clone(objGeneralPreferences)
        End If
        Return objGeneralPreferences
    End Function 'Copy

    Public Overrides Sub SetId(PKId As Guid)
        ' Only GeneralPreferencesId changes; AccountId, the configured primary field, is left as
        ' it was.
        Me.GeneralPreferencesId = PKId
    End Sub

#Region "Used to retrieve objects from General Preferences "
    Private m_objPageSize As PageSize
    ''' <summary>
    ''' On first call a PageSizes collection is created and searched with the string form of
    ''' m_gudPageSizeId; the result is cached. If the lookup yields Nothing, the cache stays empty
    ''' and every later call repeats the lookup.
    ''' </summary>
    Public Function PageSize() As PageSize
        If m_objPageSize Is Nothing Then
            Dim objPageSizes As New PageSizes
            m_objPageSize = objPageSizes.GetById(m_gudPageSizeId.ToString)
        End If
        Return m_objPageSize
    End Function

    Private m_objCurrencySymb As Currency
    ''' <summary>
    ''' Works like PageSize(): looks up the Currency by the string form of m_gudCurrencySymbol once
    ''' and caches a found result.
    ''' </summary>
    Public Function CurrencySymb() As Currency
        If m_objCurrencySymb Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objCurrencySymb = objCurrencys.GetById(m_gudCurrencySymbol.ToString)
        End If
        Return m_objCurrencySymb
    End Function

    Private m_objStandardandFormat As StandardFormat
    ''' <summary>
    ''' Looks up through a new StandardFormats collection using m_gudStandardandFormatId and caches
    ''' a found result.
    ''' </summary>
    Public Function StandardandFormat() As StandardFormat
        If m_objStandardandFormat Is Nothing Then
            Dim objStandardandFormats As New StandardFormats
            m_objStandardandFormat = objStandardandFormats.GetById(m_gudStandardandFormatId.ToString)
        End If
        Return m_objStandardandFormat
    End Function

    Private m_objStatus As Status
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatus As New ArrayList
            ' Utilities.GetStatus returns a list, and whatever was assigned to arrStatus just
            ' before is replaced by it.
            arrStatus = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            ' Only the first entry is used; an empty list leaves m_objStatus as Nothing, so the
            ' next call queries again.
            If arrStatus.Count > 0 Then
                m_objStatus = arrStatus(0)
            End If
        End If
        Return m_objStatus
    End Function

    Private m_objCreatedBy As Employee
    ''' <summary>
    ''' CreatedBy and ModifyBy keep separate caches, so when both ids name the same employee, two
    ''' lookups are made and two separate objects may be held.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            ' Uses m_gudCreatedById as it stands at first call; later changes to CreatedById are
            ' not reflected.
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString())
        End If
        Return m_objCreatedBy
    End Function

    Private m_objModifyBy As Employee
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            ' Uses m_gudModifyById as it stands at first call; assigning ModifyById afterwards
            ' leaves the cached employee unchanged.
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString())
        End If
        Return m_objModifyBy
    End Function

    Private m_objAccount As Account
    ''' <summary>
    ''' Resolves the Account for m_gudAccountId through a new Accounts collection and caches it the
    ''' same way as the other lookups.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

#End Region
    Public Overrides Function GetTableLevelClassName() As String
        ' Returns a fixed class-level name string, distinct from the table name assigned in the
        ' constructor.
        Return "GeneralPreferencess"
    End Function
#End Region

End Class 'GeneralPreferences
#End Region
