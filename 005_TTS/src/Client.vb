''' <summary>
''' Holds one row of tblClient as typed fields, and passes that table name and the ClientId key name
''' to BaseRecord through the inherited fields set in the constructor. The scalar properties are
''' plain get/set over private fields that start as empty strings, zero, Guid.Empty or 1/1/1900. The
''' Country, Status, CreatedBy, ModifyBy and Account accessors each load a related object from its
''' id field on first call and keep it. Setting an id afterwards therefore does not refresh the
''' object already held. SetId, Copy and GetTableLevelClassName override BaseRecord members.
''' </summary>
Public Class Client
    Inherits BaseRecord


#Region "Variables"
    ''' <summary>
    ''' The primary key. It stays Guid.Empty until SetId or the ClientId property assigns it.
    ''' </summary>
    Private m_gudClientId As Guid
    ''' <summary>
    ''' A whole-number identifier kept apart from the Guid key, starting at 0.
    ''' </summary>
    Private m_intID As Integer = 0
    Private m_strClientName As String = ""
    Private m_strClientNick As String = ""
    Private m_strEmailAddress As String = ""
    Private m_strAddress1 As String = ""
    Private m_strAddress2 As String = ""
    Private m_gudCountryId As Guid
    Private m_strState As String = ""
    Private m_strCity As String = ""
    Private m_strZipcode As String = ""
    Private m_strTelephone1 As String = ""
    ''' <summary>
    ''' The currency of DefaultBillingRate. The rate itself holds only the amount.
    ''' </summary>
    Private m_gudBillingRateCurrencyId As Guid
    Private m_strTelephone2 As String = ""
    Private m_strFax As String = ""
    Private m_dcDefaultBillingRate As Decimal = 0
    Private m_strWebsite As String = ""
    Private m_strDescription As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' 1/1/1900 is the same date the BillingTypes query builders treat as "no date filter", so an
    ''' unset date here and an unset filter share one value.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' Related objects stay Nothing until their accessor first loads them from the matching id
    ''' field above.
    ''' </summary>
    Private m_objCountry As Country
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

#Region "Properties"
    Public Property ClientId() As Guid
        Get
            Return m_gudClientId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientId = Value
        End Set
    End Property
    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property
    Public Property ClientName() As String
        Get
            Return m_strClientName
        End Get
        Set(ByVal Value As String)
            m_strClientName = Value
        End Set
    End Property
    Public Property ClientNick() As String
        Get
            Return m_strClientNick
        End Get
        Set(ByVal Value As String)
            m_strClientNick = Value
        End Set
    End Property
    Public Property BillingRateCurrencyId() As Guid
        Get
            Return m_gudBillingRateCurrencyId
        End Get
        Set(ByVal Value As Guid)
            m_gudBillingRateCurrencyId = Value
        End Set
    End Property
    Public Property EmailAddress() As String
        Get
            Return m_strEmailAddress
        End Get
        Set(ByVal Value As String)
            m_strEmailAddress = Value
        End Set
    End Property
    Public Property Address1() As String
        Get
            Return m_strAddress1
        End Get
        Set(ByVal Value As String)
            m_strAddress1 = Value
        End Set
    End Property
    Public Property Address2() As String
        Get
            Return m_strAddress2
        End Get
        Set(ByVal Value As String)
            m_strAddress2 = Value
        End Set
    End Property
    Public Property CountryId() As Guid
        Get
            Return m_gudCountryId
        End Get
        Set(ByVal Value As Guid)
            m_gudCountryId = Value
        End Set
    End Property
    Public Property State() As String
        Get
            Return m_strState
        End Get
        Set(ByVal Value As String)
            m_strState = Value
        End Set
    End Property
    Public Property City() As String
        Get
            Return m_strCity
        End Get
        Set(ByVal Value As String)
            m_strCity = Value
        End Set
    End Property
    Public Property Zipcode() As String
        Get
            Return m_strZipcode
        End Get
        Set(ByVal Value As String)
            m_strZipcode = Value
        End Set
    End Property
    Public Property Telephone1() As String
        Get
            Return m_strTelephone1
        End Get
        Set(ByVal Value As String)
            m_strTelephone1 = Value
        End Set
    End Property
    Public Property Telephone2() As String
        Get
            Return m_strTelephone2
        End Get
        Set(ByVal Value As String)
            m_strTelephone2 = Value
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return m_strFax
        End Get
        Set(ByVal Value As String)
            m_strFax = Value
        End Set
    End Property
    Public Property DefaultBillingRate() As Decimal
        Get
            Return m_dcDefaultBillingRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcDefaultBillingRate = Value
        End Set
    End Property
    Public Property Website() As String
        Get
            Return m_strWebsite
        End Get
        Set(ByVal Value As String)
            m_strWebsite = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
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
    ''' <summary>
    ''' Loads the country once through Countrys.GetById, passing the id as a string. If the lookup
    ''' gives Nothing, the field stays Nothing and the next call queries again. Changing CountryId
    ''' later does not clear the object already held.
    ''' </summary>
    Public Function Country() As Country
        If m_objCountry Is Nothing Then
            Dim objCountrys As New Countrys
            m_objCountry = objCountrys.GetById(m_gudCountryId.ToString)
        End If
        Country = m_objCountry
    End Function
    ''' <summary>
    ''' Status is read through Utilities.GetStatus with fixed extra arguments, and only the first
    ''' item of the returned list is kept. An empty list leaves the result Nothing, and the lookup
    ''' is repeated on the next call.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim aryTempArray As New ArrayList
            aryTempArray = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If aryTempArray.Count > 0 Then
                m_objStatus = CType(aryTempArray.Item(0), Status)
            End If
        End If
        Status = m_objStatus
    End Function
    ''' <summary>
    ''' CreatedBy and ModifyBy use separate cached fields and separate Employees lookups. The two
    ''' can therefore be different people, and each is fetched at most once after it is found.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        CreatedBy = m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        ModifyBy = m_objModifyBy
    End Function
    ''' <summary>
    ''' Same lazy pattern as Country, keyed by m_gudAccountId. A Guid.Empty id is still passed to
    ''' GetById as its string form.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Account = m_objAccount
    End Function
#End Region

    ''' <summary>
    ''' Only the table and key names are set here, and no row is read. The fields keep their
    ''' declared defaults until a loader or the caller fills them.
    ''' </summary>
    Public Sub New()
        m_strTableName = "tblClient"
        m_strPrimaryFieldName = "ClientId"
    End Sub
    ''' <summary>
    ''' Routes the base class's key assignment through the ClientId property, so BaseRecord code can
    ''' key a Client without knowing its field name.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ClientId = PKId
    End Sub
    ''' <summary>
    ''' Always returns a new Client. Only when bClone is True is Clone called to fill it from this
    ''' instance; otherwise the copy has default values and no key.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objClient As New Client
        If bClone Then
            Clone(objClient)
        End If
        Return objClient
    End Function
    ''' <summary>
    ''' Returns the fixed text "Clients", the name paired with this record type, in the same way
    ''' that BillingTypes pairs with BillingType.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "Clients"
    End Function
End Class
