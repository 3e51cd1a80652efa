Imports TTS
Namespace Global.TTS
''' <summary>
''' Holds one row of tblClientEmployee as plain fields. The related Prefix, Client, time zone,
''' status, employees and account are loaded from their own tables by the stored Guid keys, but only
''' when first asked for.
''' </summary>
Public Class ClientEmployee
    Inherits BaseRecord

    ''' <summary>
    ''' Primary key. SetId writes it, and the constructor names ClientEmployeeId as the primary
    ''' field, so the property and the column name have to stay in step.
    ''' </summary>
    Private m_gudClientEmployeeId As Guid
    Private m_gudPrefixId As Guid
    Private m_strFirstName As String = ""
    Private m_strMiddleInitial As String = ""
    Private m_strLastName As String = ""
    Private m_gudClientId As Guid
    Private m_gudTimesZoneId As Guid
    Private m_strLoginId As String = ""
    Private m_strPassword As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The date fields start at a fixed literal date instead of the DateTime default, so a date
    ''' that was never assigned reads back as that literal.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = New Date(1900, 1, 1)
    Private m_dtCreationDate As DateTime = New Date(1900, 1, 1)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = New Date(1900, 1, 1)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    Private m_strLayoutLeft As String = ""
    Private m_strColor As String = ""
    Private m_strLayout As String = ""
    Private m_strLayoutTop As String = ""
    Private m_strEmailAddress As String = ""

    Sub New()
        ' The table and key-column names go into fields inherited from BaseRecord rather than
        ' fields declared here; renaming the table or its key column means changing these strings.
        Me.m_strTableName = "tblClientEmployee"
        Me.m_strPrimaryFieldName = "ClientEmployeeId"
    End Sub

    Public Property ClientEmployeeId() As Guid
        Get
            Return m_gudClientEmployeeId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientEmployeeId = Value
        End Set
    End Property

    Public Property PrefixId() As Guid
        Get
            Return m_gudPrefixId
        End Get
        Set(ByVal Value As Guid)
            m_gudPrefixId = Value
        End Set
    End Property

    Public Property FirstName() As String
        Get
            Return m_strFirstName
        End Get
        Set(ByVal Value As String)
            m_strFirstName = Value
        End Set
    End Property

    Public Property MiddleInitial() As String
        Get
            Return m_strMiddleInitial
        End Get
        Set(ByVal Value As String)
            m_strMiddleInitial = Value
        End Set
    End Property

    Public ReadOnly Property FullName As String
        Get
            ' RTrim drops the space left by an empty middle initial, so "Ann", "", "Lee" gives
            ' "Ann Lee" and "Ann", "B", "Lee" gives "Ann B Lee". With both first name and initial
            ' empty, the result is " Lee", with a leading space.
            Return RTrim(FirstName & " " & MiddleInitial) & " " & LastName
        End Get
    End Property

    Public Property LastName() As String
        Get
            Return m_strLastName
        End Get
        Set(ByVal Value As String)
            m_strLastName = Value
        End Set
    End Property

    Public Property ClientId() As Guid
        Get
            Return m_gudClientId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientId = Value
        End Set
    End Property

    Public Property TimesZoneId() As Guid
        Get
            Return m_gudTimesZoneId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimesZoneId = Value
        End Set
    End Property

    Public Property LoginId() As String
        Get
            Return m_strLoginId
        End Get
        Set(ByVal Value As String)
            m_strLoginId = Value
        End Set
    End Property

    ''' <summary>
    ''' The password is stored and returned exactly as assigned; this class does not transform it in
    ''' either direction.
    ''' </summary>
    Public Property Password() As String
        Get
            Return m_strPassword
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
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

    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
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

    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)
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

    Public Property LayoutLeft() As String
        Get
            Return m_strLayoutLeft
        End Get
        Set(ByVal Value As String)
            m_strLayoutLeft = Value
        End Set
    End Property

    Public Property Color() As String
        Get
            Return m_strColor
        End Get
        Set(ByVal Value As String)
            m_strColor = Value
        End Set
    End Property

    Public Property Layout() As String
        Get
            Return m_strLayout
        End Get
        Set(ByVal Value As String)
            m_strLayout = Value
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

    Public Property LayoutTop() As String
        Get
            Return m_strLayoutTop
        End Get
        Set(ByVal Value As String)
            m_strLayoutTop = Value
        End Set
    End Property

    ''' <summary>
    ''' Lazy loader. The first call looks the prefix up by the string form of PrefixId and caches
    ''' the result. Changing PrefixId afterwards does not clear the cache, so Prefix() keeps
    ''' returning the old object. If GetById gives Nothing, nothing is cached and the next call
    ''' queries again.
    ''' </summary>
    Private m_objPrefix As Prefix
    Public Function Prefix() As Prefix
        If m_objPrefix Is Nothing Then
            Dim objPrefixs As New TTS.Prefixs
            m_objPrefix = objPrefixs.GetById(m_gudPrefixId.ToString)
        End If
        Return m_objPrefix
    End Function

    ''' <summary>
    ''' Same caching as Prefix(): it loads once through Clients.GetById and does not reload if
    ''' ClientId changes later.
    ''' </summary>
    Private m_objClient As Client
    Public Function Client() As Client
        If m_objClient Is Nothing Then
            Dim objClients As New TTS.Clients
            m_objClient = objClients.GetById(m_gudClientId.ToString)
        End If
        Return m_objClient
    End Function

    ''' <summary>
    ''' Loaded through TTS.TimeZones by TimesZoneId, with the same load-once cache as the other
    ''' related objects.
    ''' </summary>
    Private m_objTimesZone As TimeZone
    Public Function Timezone() As TimeZone
        If m_objTimesZone Is Nothing Then
            Dim objTimesZones As New TTS.TimeZones
            m_objTimesZone = objTimesZones.GetById(m_gudTimesZoneId.ToString)
        End If
        Return m_objTimesZone
    End Function

    Private m_objStatus As Status
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            ' The new ArrayList is replaced at once by the list GetStatus returns; only that
            ' returned list is used.
            Dim objStatuss As New ArrayList
            objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            ' Only the first match is kept. An empty list leaves m_objStatus as Nothing, so every
            ' later call runs GetStatus again.
            If objStatuss.Count > 0 Then
                m_objStatus = objStatuss(0)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' CreatedBy and ModifyBy both resolve through Employees, not ClientEmployees, and each has its
    ''' own cache. They can therefore hold two separate objects even when both Ids are equal.
    ''' </summary>
    Private m_objCreatedBy As Employee
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New TTS.Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Private m_objModifyBy As Employee
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New TTS.Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Private m_objAccount As Account
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New TTS.Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Stores the key in ClientEmployeeId, the property that matches the primary field named in the
    ''' constructor.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.ClientEmployeeId = PKId
    End Sub

    ''' <summary>
    ''' This always returns a new ClientEmployee. With bClone False it is a fresh default record
    ''' that carries none of this object's values. With True, the new object is passed to the
    ''' inherited Clone together with this one.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewClientEmployee As New TTS.ClientEmployee
        If bClone Then
            Me.Clone(objNewClientEmployee)
        End If
        Return objNewClientEmployee
    End Function

    ''' <summary>
    ''' Returns the name of the collection class, TTS.ClientEmployees, which ClientEmployeeRole uses
    ''' to load these records.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ClientEmployees"
    End Function

End Class
End Namespace
