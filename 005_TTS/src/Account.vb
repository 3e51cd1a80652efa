''' <summary>
''' Holds one tblAccount row, keyed by AccountId, as a BaseRecord. Plain properties read and write
''' private fields, and accessor functions turn the stored foreign-key Guids into related objects.
''' Each accessor queries only when its cache field is Nothing, through Utilities.GetStatus or a
''' collection class's GetById, and then keeps the result. Setting an id property does not clear
''' that cache, so set the ids before calling the accessors. SetId, Copy and GetTableLevelClassName
''' are the overrides BaseRecord expects.
''' </summary>
Public Class Account
    Inherits BaseRecord

    ''' <summary>
    ''' String fields without an initializer start as Nothing, while LoginId, Password, InitialKey
    ''' and ZipCode start as "". Code reading these values must allow for either.
    ''' </summary>
    Private m_strOrganizationInformation As String
    Private m_strAddress1 As String
    Private m_strAddress2 As String
    Private m_strStateProvince As String
    Private m_strCity As String
    ''' <summary>
    ''' Guid fields start as Guid.Empty until they are set.
    ''' </summary>
    Private m_gudCountryId As Guid
    Private m_strTelephone As String
    Private m_strFax As String
    Private m_strCompanyURL As String
    Private m_gudCurrencyId As Guid
    Private m_gudUserInterfaceLanguageId As Guid
    Private m_gudTimeZoneId As Guid
    Private m_strEmailAddress As String
    Private m_strFirstName As String
    Private m_strMiddleName As String
    Private m_strLastName As String
    Private m_gudAccountId As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Date fields default to 1/1/1900 rather than Date.MinValue, the same date that AbsenceTypes
    ''' treats as meaning no filter.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_strLoginId As String = ""
    Private m_gudAccountTypeId As Guid
    Private m_dtStartDate As Date = #1/1/1900#
    Private m_dtExpiryDate As Date = #1/1/1900#
    Private m_intNumberOfUser As Integer = 0
    Private m_gudPaymentCode As Guid
    Private m_gudOrganization As Guid
    Private m_strPassword As String = ""
    Private m_strInitialKey As String = ""
    Private m_gudPackageId As Guid
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_strZipCode As String = ""


    ''' <summary>
    ''' Caches for the accessor functions below. Each one stays Nothing until its lookup returns an
    ''' object.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objAccountType As AccountType
    Private m_objOrganizati As Organization
    Private m_objPackage As Package
    Private m_objTimezone As TimeZone
    Private m_objCountry As Country
    Private m_objCurrency As Currency
    Private m_objLanguage As Language

    ''' <summary>
    ''' No database access happens here, and every field keeps its declared default until it is set.
    ''' </summary>
    Public Sub New()

        m_strTableName = "tblAccount"
        m_strPrimaryFieldName = "AccountId"
    End Sub

    ''' <summary>
    ''' Each getter returns its value by assigning to the property name. Setters store the value
    ''' without validation and leave the matching cached object, here m_objCurrency, untouched.
    ''' </summary>
    Public Property CurrencyId() As Guid
        Get
            CurrencyId = m_gudCurrencyId
        End Get
        Set(ByVal Value As Guid)
            m_gudCurrencyId = Value
        End Set
    End Property
    Public Property TimeZoneId() As Guid
        Get
            TimeZoneId = m_gudTimeZoneId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimeZoneId = Value
        End Set
    End Property
    Public Property UserInterfaceLanguageId() As Guid
        Get
            UserInterfaceLanguageId = m_gudUserInterfaceLanguageId
        End Get
        Set(ByVal Value As Guid)
            m_gudUserInterfaceLanguageId = Value
        End Set
    End Property

    Public Property CountryId() As Guid
        Get
            CountryId = m_gudCountryId
        End Get
        Set(ByVal Value As Guid)
            m_gudCountryId = Value
        End Set
    End Property
    Public Property ZipCode() As String
        Get
            ZipCode = m_strZipCode
        End Get
        Set(ByVal Value As String)
            m_strZipCode = Value
        End Set
    End Property

    Public Property LastName() As String
        Get
            LastName = m_strLastName
        End Get
        Set(ByVal Value As String)
            m_strLastName = Value
        End Set
    End Property
    Public Property MiddleName() As String
        Get
            MiddleName = m_strMiddleName
        End Get
        Set(ByVal Value As String)
            m_strMiddleName = Value
        End Set
    End Property
    Public Property FirstName() As String
        Get
            FirstName = m_strFirstName
        End Get
        Set(ByVal Value As String)
            m_strFirstName = Value
        End Set
    End Property
    Public Property EmailAddress() As String
        Get
            EmailAddress = m_strEmailAddress
        End Get
        Set(ByVal Value As String)
            m_strEmailAddress = Value
        End Set
    End Property
    Public Property CompanyURL() As String
        Get
            CompanyURL = m_strCompanyURL
        End Get
        Set(ByVal Value As String)
            m_strCompanyURL = Value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Fax = m_strFax
        End Get
        Set(ByVal Value As String)
            m_strFax = Value
        End Set
    End Property
    Public Property Telephone() As String
        Get
            Telephone = m_strTelephone
        End Get
        Set(ByVal Value As String)
            m_strTelephone = Value
        End Set
    End Property
    Public Property City() As String
        Get
            City = m_strCity
        End Get
        Set(ByVal Value As String)
            m_strCity = Value
        End Set
    End Property
    Public Property StateProvince() As String
        Get
            StateProvince = m_strStateProvince
        End Get
        Set(ByVal Value As String)
            m_strStateProvince = Value
        End Set
    End Property
    Public Property Address2() As String
        Get
            Address2 = m_strAddress2
        End Get
        Set(ByVal Value As String)
            m_strAddress2 = Value
        End Set
    End Property
    Public Property Address1() As String
        Get

            Address1 = m_strAddress1
        End Get
        Set(ByVal Value As String)
            m_strAddress1 = Value
        End Set
    End Property

    Public Property OrganizationInformation() As String
        Get
            OrganizationInformation = m_strOrganizationInformation
        End Get
        Set(ByVal Value As String)
            m_strOrganizationInformation = Value
        End Set
    End Property

    ''' <summary>
    ''' SetId also writes this property, so the key set through the base class and AccountId share
    ''' one field.
    ''' </summary>
    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property
    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property
    ''' <summary>
    ''' StatusChangeDate, StartDate, ExpiryDate and CreationDate expose Date fields as DateTime. In
    ''' Visual Basic these are the same type, so no conversion occurs.
    ''' </summary>
    Public Property StatusChangeDate() As DateTime
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property
    Public Property LoginId() As String
        Get
            LoginId = m_strLoginId
        End Get
        Set(ByVal Value As String)
            m_strLoginId = Value
        End Set
    End Property
    Public Property AccountTypeId() As Guid
        Get
            AccountTypeId = m_gudAccountTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountTypeId = Value
        End Set
    End Property
    Public Property StartDate() As DateTime
        Get
            StartDate = m_dtStartDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStartDate = Value
        End Set
    End Property
    Public Property ExpiryDate() As DateTime
        Get
            ExpiryDate = m_dtExpiryDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtExpiryDate = Value
        End Set
    End Property
    Public Property NumberOfUser() As Integer
        Get
            NumberOfUser = m_intNumberOfUser
        End Get
        Set(ByVal Value As Integer)
            m_intNumberOfUser = Value
        End Set
    End Property
    Public Property PaymentCode() As Guid
        Get
            PaymentCode = m_gudPaymentCode
        End Get
        Set(ByVal Value As Guid)
            m_gudPaymentCode = Value
        End Set
    End Property
    Public Property Organization() As Guid
        Get
            Organization = m_gudOrganization
        End Get
        Set(ByVal Value As Guid)
            m_gudOrganization = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Password = m_strPassword
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
        End Set
    End Property
    Public Property InitialKey() As String
        Get
            InitialKey = m_strInitialKey
        End Get
        Set(ByVal Value As String)
            m_strInitialKey = Value
        End Set
    End Property
    Public Property PackageId() As Guid
        Get
            PackageId = m_gudPackageId
        End Get
        Set(ByVal Value As Guid)
            m_gudPackageId = Value
        End Set
    End Property
    Public Property CreationDate() As DateTime
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the status by the text form of m_gudStatusId and keeps only the first item of the
    ''' returned list. If the list is empty, m_objStatus stays Nothing, so each later call queries
    ''' again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrData As New ArrayList
            arrData = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If arrData.Count > 0 Then
                m_objStatus = CType(arrData(0), Status)
            End If
        End If
        Return m_objStatus
    End Function
    ''' <summary>
    ''' Same lazy pattern through AccountTypes.GetById. If that returns Nothing, the lookup is
    ''' repeated on every call.
    ''' </summary>
    Public Function AccountType() As AccountType
        If m_objAccountType Is Nothing Then
            Dim obj As New AccountTypes
            m_objAccountType = obj.GetById(m_gudAccountTypeId.ToString())

        End If
        Return m_objAccountType
    End Function
    ''' <summary>
    ''' Organizati returns the object for the Organization property, because that name is already
    ''' used by the Guid property. The object is looked up through Organizations.GetById.
    ''' </summary>
    Public Function Organizati() As Organization
        If m_objOrganizati Is Nothing Then
            Dim obj As New Organizations
            m_objOrganizati = obj.GetById(m_gudOrganization.ToString())

        End If
        Return m_objOrganizati
    End Function
    ''' <summary>
    ''' Resolved from PackageId. A cached package is returned even if PackageId has changed since it
    ''' was loaded.
    ''' </summary>
    Public Function Package() As Package
        If m_objPackage Is Nothing Then
            Dim obj As New Packages
            m_objPackage = obj.GetById(m_gudPackageId.ToString())

        End If
        Return m_objPackage
    End Function
    ''' <summary>
    ''' Resolved from TimeZoneId through TimeZones.GetById.
    ''' </summary>
    Public Function TimeZone() As TimeZone
        If m_objTimezone Is Nothing Then
            Dim obj As New TimeZones
            m_objTimezone = obj.GetById(m_gudTimeZoneId.ToString())

        End If
        Return m_objTimezone
    End Function
    ''' <summary>
    ''' The collection class used here is Countrys, and it resolves CountryId.
    ''' </summary>
    Public Function Country() As Country
        If m_objCountry Is Nothing Then
            Dim obj As New Countrys
            m_objCountry = obj.GetById(m_gudCountryId.ToString())

        End If
        Return m_objCountry
    End Function
    ''' <summary>
    ''' Resolved from CurrencyId through Currencys.GetById.
    ''' </summary>
    Public Function Currency() As Currency
        If m_objCurrency Is Nothing Then
            Dim obj As New Currencys
            m_objCurrency = obj.GetById(m_gudCurrencyId.ToString())

        End If
        Return m_objCurrency
    End Function
    ''' <summary>
    ''' The key is UserInterfaceLanguageId, since no field is named after Language itself.
    ''' </summary>
    Public Function Language() As Language
        If m_objLanguage Is Nothing Then
            Dim obj As New Languages
            m_objLanguage = obj.GetById(m_gudUserInterfaceLanguageId.ToString())

        End If
        Return m_objLanguage
    End Function

    ''' <summary>
    ''' Goes through the AccountId property, so it writes m_gudAccountId and nothing else.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        AccountId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False, the result is a blank Account holding only the constructor defaults. With
    ''' True, the new object is passed to the inherited Clone before it is returned. The return type
    ''' is Object, so callers must cast it back to Account.
    ''' </summary>
    Public Overloads Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim newAccount As New Account
        If bClone Then
            Me.Clone(newAccount)
        End If
        Return newAccount
    End Function
    ''' <summary>
    ''' Fixed text, not derived from any type, so it does not follow a rename of a class.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Accounts"
    End Function
End Class
