''' <summary>
''' Holds one organization row with its contact, address, status and audit fields. The Country,
''' TimeZone, Status, CreatedBy, ModifyBy and Account functions each look up the related record from
''' the matching id field on first use and cache it in a private field. Nothing in this class clears
''' those caches, so changing an id property after its object was loaded leaves the earlier object
''' in place.
''' </summary>
Public Class Organization

    Inherits BaseRecord

#Region "Variables"

    Private m_gudOrganizationId As Guid
    Private m_strName As String = ""
    Private m_strEmail As String = ""
    Private m_strAddress1 As String = ""
    Private m_strAddress2 As String = ""
    Private m_strZipCode As String = ""
    Private m_strCity As String = ""
    Private m_gudCountryId As Guid
    Private m_strTelephones As String = ""
    Private m_strFax As String = ""
    Private m_gudTimeZoneId As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The three date fields start from the same fixed tick count rather than the default Date
    ''' value.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = New Date(599266080000000000)
    Private m_gudCreatedById As Guid
    Private m_dtCreationDate As Date = New Date(599266080000000000)
    Private m_dtModificationDate As Date = New Date(599266080000000000)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' Caches for the related-object functions below. Each stays Nothing until its function first
    ''' finds a record.
    ''' </summary>
    Private m_objCountry As Country
    Private m_objTimeZone As TimeZone
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        m_strTableName = "tblOrganization"
        m_strPrimaryFieldName = "AccountId"
    End Sub

#End Region

#Region " Properties "

    Public Property OrganizationId() As Guid
        Get
            Return m_gudOrganizationId
        End Get
        Set(ByVal Value As Guid)
            m_gudOrganizationId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return m_strEmail
        End Get
        Set(ByVal Value As String)
            m_strEmail = Value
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

    Public Property ZipCode() As String
        Get
            Return m_strZipCode
        End Get
        Set(ByVal Value As String)
            m_strZipCode = Value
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

    Public Property CountryId() As Guid
        Get
            Return m_gudCountryId
        End Get
        Set(ByVal Value As Guid)
            m_gudCountryId = Value
        End Set
    End Property

    Public Property Telephones() As String
        Get
            Return m_strTelephones
        End Get
        Set(ByVal Value As String)
            m_strTelephones = Value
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

    Public Property TimeZoneId() As Guid
        Get
            Return m_gudTimeZoneId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimeZoneId = Value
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

    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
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
    ''' On first call, looks up the country by passing the CountryId string to Countrys.GetById and
    ''' caches the cast result. If the lookup gives Nothing, the next call queries again, because
    ''' only a filled cache skips the lookup.
    ''' </summary>
    Public Function Country() As Country
        If m_objCountry Is Nothing Then
            Dim Countrys As New Countrys()
            m_objCountry = CType(Countrys.GetById(m_gudCountryId.ToString()), Country)
        End If
        Country = m_objCountry
    End Function

    ''' <summary>
    ''' Uses the same caching pattern as Country, keyed by TimeZoneId through TimeZones.GetById.
    ''' </summary>
    Public Function TimeZone() As TimeZone
        If m_objTimeZone Is Nothing Then
            Dim TimeZones As New TimeZones()
            m_objTimeZone = CType(TimeZones.GetById(m_gudTimeZoneId.ToString()), TimeZone)
        End If
        TimeZone = m_objTimeZone
    End Function

    ''' <summary>
    ''' Asks Utilities.GetStatus for the status id and keeps the first record of the returned list.
    ''' An empty list leaves the cache Nothing, so Status returns Nothing and queries again on the
    ''' next call.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrResults As New ArrayList
            arrResults = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If arrResults.Count > 0 Then
                m_objStatus = CType(arrResults(0), Status)
            End If
        End If
        Status = m_objStatus
    End Function

    ''' <summary>
    ''' Resolves CreatedById through Employees.GetById and caches the result. ModifyBy below does
    ''' the same with ModifyById in a separate cache field.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim Employees As New Employees()
            m_objCreatedBy = CType(Employees.GetById(m_gudCreatedById.ToString()), Employee)
        End If
        CreatedBy = m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim Employees As New Employees()
            m_objModifyBy = CType(Employees.GetById(m_gudModifyById.ToString()), Employee)
        End If
        ModifyBy = m_objModifyBy
    End Function

    ''' <summary>
    ''' Uses the same caching pattern, resolving AccountId through Accounts.GetById.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim Accounts As New Accounts()
            m_objAccount = CType(Accounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Account = m_objAccount
    End Function

#End Region

#Region " Methods "
    ''' <summary>
    ''' Stores the supplied key in OrganizationId and leaves AccountId unchanged.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        OrganizationId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new Organization. The inherited Clone copies values into it only when
    ''' bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim obj As New Organization()
        If bClone = True Then
            Clone(obj)
        End If
        Copy = obj
    End Function
#End Region

    ''' <summary>
    ''' Names the table-level class paired with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Organizations"
    End Function
End Class 'Organization
