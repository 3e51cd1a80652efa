''' <summary>
''' Holds one client department record with its code, name and location, plus Guid links to its
''' client, status, creating and modifying employees and account. Each linked object is fetched on
''' first request from its Guid, through a collection's GetById or the shared status query. It is
''' then kept in a private field, so later calls return the same instance. The constructor and
''' overrides give the inherited record code the table name, key field name, a way to set the key, a
''' copy routine and a collection class name.
''' </summary>
Public Class ClientDepartment
    Inherits BaseRecord

    ''' <summary>
    ''' Guid primary key; SetId writes here, separately from the integer ID below.
    ''' </summary>
    Private m_gudClientDepartmentId As Guid
    Private m_intID As Integer = 0
    Private m_strDepartmentCode As String = ""
    Private m_strDepartmentName As String = ""
    Private m_strLocation As String = ""
    Private m_gudClientId As Guid
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Every date field starts at the same fixed default rather than Date.MinValue, so an unset
    ''' date reads back as that default.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' Cache fields for the related objects; each stays Nothing until its matching function is
    ''' first called and finds a result.
    ''' </summary>
    Private m_objClient As Client
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    Public Sub New()
        MyBase.New()
        ' Both are inherited fields, set here so the base class knows which table and key column
        ' this record maps to.
        m_strTableName = "tblClientDepartment"
        m_strPrimaryFieldName = "ClientDepartmentId"
    End Sub
    Public Property ClientDepartmentId() As Guid
        Get
            Return m_gudClientDepartmentId
        End Get
        Set(ByVal value As Guid)
            m_gudClientDepartmentId = value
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
    Public Property DepartmentCode() As String
        Get
            Return m_strDepartmentCode
        End Get
        Set(ByVal value As String)
            m_strDepartmentCode = value
        End Set
    End Property
    Public Property DepartmentName() As String
        Get
            Return m_strDepartmentName
        End Get
        Set(ByVal value As String)
            m_strDepartmentName = value
        End Set
    End Property
    Public Property Location() As String
        Get
            Return m_strLocation
        End Get
        Set(ByVal value As String)
            m_strLocation = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this does not clear an already loaded Client, so Client() keeps returning the object
    ''' found for the earlier Guid.
    ''' </summary>
    Public Property ClientId() As Guid
        Get
            Return m_gudClientId
        End Get
        Set(ByVal value As Guid)
            m_gudClientId = value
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
    Public Function Client() As Client
        ' Only a non-Nothing lookup result is cached; if GetById returns Nothing, every later call
        ' repeats the lookup.
        If m_objClient Is Nothing Then
            Dim objClients As New Clients
            m_objClient = objClients.GetById(m_gudClientId.ToString)
        End If
        Return m_objClient
    End Function
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim colStatus As New ArrayList
            ' The Guid is passed in its string form, and the returned list replaces the empty
            ' ArrayList created just above.
            colStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            ' Only the first match is kept; an empty list leaves the cache Nothing, so this
            ' returns Nothing and queries again next time.
            If colStatus.Count > 0 Then m_objStatus = colStatus(0)
        End If
        Return m_objStatus
    End Function
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            ' Creator and modifier use separate caches, so even when both ids name the same
            ' employee each function does its own lookup.
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function
    ''' <summary>
    ''' Lets base-class code assign a new key without knowing this class's property name.
    ''' </summary>
    Public Overrides Sub SetId(PKId As Guid)
        ClientDepartmentId = PKId
    End Sub
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        ' Without bClone the result is a new empty record; with it, the new object is passed to
        ' the inherited Clone to be filled.
        Dim objCopy As New ClientDepartment
        If bClone Then
            Clone(objCopy)
        End If
        Return objCopy
    End Function
    ''' <summary>
    ''' Returns the collection class name as a plain string for code that works from the name.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ClientDepartments"
    End Function
End Class
