' Describes one row of tblCurrencyExchangeRate: a rate for CurrencyId against BaseCurrencyId over
' a StartDate to EndDate span, plus status, audit and account fields. Each foreign key Guid has a
' matching function that loads the related record on its first call, either through a new table
' object or through Utilities.GetStatus, and keeps it in a private field. SetId, Copy and
' GetTableLevelClassName tie the class into the BaseRecord machinery.
Imports TTSL

Public Class CurrencyExchangeRate
    Inherits BaseRecord

    Private m_gudCurrencyExchangeRateId As Guid
    Private m_intID As Integer = 0
    Private m_gudCurrencyId As Guid
    Private m_dcExchangeRate As Decimal = 0
    ''' <summary>
    ''' Date fields start at 1/1/1900 rather than the Date type's default, so a record whose dates
    ''' were never filled carries that value.
    ''' </summary>
    Private m_dtStartDate As Date = #1/1/1900#
    Private m_dtEndDate As Date = #1/1/1900#
    Private m_gudBaseCurrencyId As Guid
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' These hold related records once loaded. Only the lookup functions below fill them, and
    ''' nothing clears them when the matching Id property changes, so a later Id change still
    ''' returns the earlier object.
    ''' </summary>
    Private m_objCurrency As Currency
    Private m_objBaseCurrency As Currency
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()

        MyBase.New()

        ' Table and key column names are set after the base constructor runs;
        ' m_strPrimaryFieldName must stay in step with the property that SetId fills.
        Me.m_strTableName = "tblCurrencyExchangeRate"
        Me.m_strPrimaryFieldName = "CurrencyExchangeRateId"
    End Sub

    Public Property CurrencyExchangeRateId() As Guid
        Get
            Return m_gudCurrencyExchangeRateId
        End Get
        Set(ByVal value As Guid)
            m_gudCurrencyExchangeRateId = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal value As Integer)
            m_intID = value
        End Set
    End Property

    Public Property CurrencyId() As Guid
        Get
            Return m_gudCurrencyId
        End Get
        Set(ByVal value As Guid)
            m_gudCurrencyId = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal keeps the rate exact in base ten; a new record starts with a rate of 0.
    ''' </summary>
    Public Property ExchangeRate() As Decimal
        Get
            Return m_dcExchangeRate
        End Get
        Set(ByVal value As Decimal)
            m_dcExchangeRate = value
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

    Public Property BaseCurrencyId() As Guid
        Get
            Return m_gudBaseCurrencyId
        End Get
        Set(ByVal value As Guid)
            m_gudBaseCurrencyId = value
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

    ''' <summary>
    ''' Loads the Currency for CurrencyId on the first call and returns the cached object after
    ''' that. If GetById yields Nothing, the field stays empty and the lookup runs again on the next
    ''' call.
    ''' </summary>
    Public Function Currency() As Currency
        If (m_objCurrency Is Nothing) Then
            Dim objTCurrencys As New Currencys

            m_objCurrency = objTCurrencys.GetById(Me.m_gudCurrencyId.ToString)
        End If

        Return m_objCurrency
    End Function
    ''' <summary>
    ''' Performs the same lazy load as Currency, but keyed by BaseCurrencyId and cached in its own
    ''' separate field.
    ''' </summary>
    Public Function BaseCurrency() As Currency
        If (m_objBaseCurrency Is Nothing) Then
            Dim objTCurrencys As New Currencys

            m_objBaseCurrency = objTCurrencys.GetById(Me.m_gudBaseCurrencyId.ToString)
        End If

        Return m_objBaseCurrency
    End Function
    ''' <summary>
    ''' Asks Utilities.GetStatus for the status matching this StatusId and keeps the first entry. An
    ''' empty list leaves the field as Nothing, so the query repeats on the next call.
    ''' </summary>
    Public Function Status() As Status
        If (m_objStatus Is Nothing) Then
            Dim arlStatus As New ArrayList
            arlStatus = Utilities.GetStatus(Me.m_gudStatusId.ToString, True, False, "")
            If (arlStatus.Count > 0) Then
                m_objStatus = arlStatus(0)
            End If
        End If

        Return m_objStatus
    End Function
    ''' <summary>
    ''' CreatedBy and ModifyBy each look up an Employee by their own Id field and cache the result
    ''' separately.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If (m_objCreatedBy Is Nothing) Then
            Dim objTEmployees As New Employees

            m_objCreatedBy = objTEmployees.GetById(Me.m_gudCreatedById.ToString)
        End If

        Return m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If (m_objModifyBy Is Nothing) Then
            Dim objTEmployees As New Employees

            m_objModifyBy = objTEmployees.GetById(Me.m_gudModifyById.ToString)
        End If

        Return m_objModifyBy
    End Function
    ''' <summary>
    ''' Loads the Account for AccountId once and caches it, like the other lookups.
    ''' </summary>
    Public Function Account() As Account
        If (m_objAccount Is Nothing) Then
            Dim objTAccounts As New Accounts

            m_objAccount = objTAccounts.GetById(Me.m_gudAccountId.ToString)
        End If

        Return m_objAccount
    End Function

    ''' <summary>
    ''' Routes a primary key Guid into CurrencyExchangeRateId, the column named as the primary key
    ''' in the constructor.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.CurrencyExchangeRateId = PKId
    End Sub
    ''' <summary>
    ''' Returns a blank CurrencyExchangeRate unless bClone is set, in which case the inherited Clone
    ''' fills the new object first.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewCurrencyExchangeRate As New CurrencyExchangeRate
        If bClone Then
            Me.Clone(objNewCurrencyExchangeRate)
        End If
        Return objNewCurrencyExchangeRate
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "CurrencyExchangeRates"
    End Function
End Class
