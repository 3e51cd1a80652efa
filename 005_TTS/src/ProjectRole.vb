''' <summary>
''' Holds one row of tblProjectRole as plain properties over private fields, with ProjectRoleId as
''' the key. Status, CreatedBy, ModifyBy and Account turn the stored Guid keys into objects by
''' querying on first call and caching what they find, so the matching Id properties should be set
''' before those functions are called. Copy builds a fresh instance and only fills it when cloning
''' is asked for.
''' </summary>
Public Class ProjectRole
    Inherits BaseRecord
    
    Private m_gudProjectRoleId As Guid
    Private m_strLDAPRole As String = ""
    Private m_strName As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The date fields start at the fixed default shown rather than at Date.MinValue, so a record
    ''' whose dates were never set reads back that value.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = New Date(1900, 1, 1)
    Private m_dtCreationDate As Date = New Date(1900, 1, 1)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = New Date(1900, 1, 1)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Caches for the lookup functions below; each stays Nothing until its function first gets a
    ''' non-empty result.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    ''' <summary>
    ''' Sets the inherited table and key-column names; SetId writes the key into ProjectRoleId, the
    ''' property that matches this key-column name.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_strTableName = "tblProjectRole"
        m_strPrimaryFieldName = "ProjectRoleId"
    End Sub

    Public Property ProjectRoleId() As Guid
        Get
            Return m_gudProjectRoleId
        End Get
        Set(value As Guid)
            m_gudProjectRoleId = value
        End Set
    End Property

    Public Property LDAPRole() As String
        Get
            Return m_strLDAPRole
        End Get
        Set(value As String)
            m_strLDAPRole = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(value As String)
            m_strName = value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property

    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(value As Date)
            m_dtStatusChangeDate = value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(value As Date)
            m_dtCreationDate = value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(value As Guid)
            m_gudCreatedById = value
        End Set
    End Property

    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(value As Date)
            m_dtModificationDate = value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(value As Guid)
            m_gudModifyById = value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    ''' <summary>
    ''' Queries by StatusId on first use and keeps only the first item of the returned list. An
    ''' empty list leaves the cache Nothing, so Nothing is returned and the query repeats on the
    ''' next call. Once filled, the cached object is kept even if StatusId is set again later.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arlStatus As New ArrayList
            arlStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arlStatus.Count > 0 Then
                m_objStatus = CType(arlStatus.Item(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Same caching pattern as Status: the lookup by CreatedById runs only while the cache is
    ''' Nothing, so a Nothing result is looked up again on every call.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return (m_objCreatedBy)
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return (m_objModifyBy)
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return (m_objAccount)
    End Function

    ''' <summary>
    ''' Lets base-class code assign a new primary key without knowing this type's key property.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ProjectRoleId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new ProjectRole; it keeps its defaults unless bClone is True, in which case
    ''' it is passed to the inherited Clone.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objProjectRole As New ProjectRole

        If bClone Then Clone(objProjectRole)

        Return objProjectRole
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "ProjectRole"
    End Function

End Class
