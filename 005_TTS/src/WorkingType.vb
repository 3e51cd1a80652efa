''' <summary>
''' Holds one row of the working-type table as plain fields, and in its constructor tells BaseRecord
''' which table and primary-key column it maps to. The related Status, creator, modifier and Account
''' objects are looked up from the stored GUIDs the first time their accessor is called, then cached
''' in private fields. Those caches are not cleared when StatusId, CreatedById, ModifyById or
''' AccountId change, so an accessor called after such a change still returns the object loaded
''' earlier. The BaseRecord overrides let shared table code assign the primary key, create copies
''' and find the table-level class WorkingTypes.
''' </summary>
Public Class WorkingType
    Inherits BaseRecord

    Private m_gudWorkingTypeId As Guid
    Private m_intID As Int32 = 0
    Private m_strCode As String = ""
    Private m_strName As String = ""
    Private m_intSortOrder As Int32 = 0    
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' 1/1/1900 is the same value WorkingTypes treats as "no date filter", so a record whose dates
    ''' were never set matches that default.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#    
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' Lazy caches filled by Status, CreatedBy, ModifyBy and Account; each stays Nothing until its
    ''' accessor first runs.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy, m_objModifyBy As Employee
    Private m_objAccount As Account
    ''' <summary>
    ''' Sets the inherited table and primary-key names that the base classes read when building SQL
    ''' for this record.
    ''' </summary>
    Public Sub New()
        m_strTableName = "tblWorkingType"
        m_strPrimaryFieldName = "WorkingTypeId"
    End Sub
#Region "Properties"
    Public Property WorkingTypeId() As Guid
        Get
            Return m_gudWorkingTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudWorkingTypeId = Value
        End Set
    End Property
    Public Property ID() As Int32
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Int32)
            m_intID = Value
        End Set
    End Property
    Public Property Code() As String
        Get
            Return m_strCode
        End Get
        Set(ByVal Value As String)
            m_strCode = Value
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
    Public Property SortOrder() As Int32
        Get
            Return m_intSortOrder
        End Get
        Set(ByVal Value As Int32)
            m_intSortOrder = Value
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
#End Region
#Region "Public Methods"
    Public Function Status() As Status
        ' The status is looked up by the GUID's string form; if GetStatus returns an empty list
        ' the cache stays Nothing, so the next call queries again.
        If m_objStatus Is Nothing Then
            Dim alStatuss As New ArrayList
            alStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If alStatuss.Count > 0 Then
                m_objStatus = alStatuss(0)
            End If
        End If
        Status = m_objStatus
    End Function
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            ' Whatever GetById returns is cached; only a Nothing result causes a fresh lookup on
            ' the next call.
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
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If

        Account = m_objAccount
    End Function
#End Region
#Region "Public Methods from BaseRecord"

    ''' <summary>
    ''' Lets shared base code set the key without knowing it is stored in WorkingTypeId.
    ''' </summary>
    Public Overrides Overloads Sub SetId(ByVal PKId As System.Guid)
        WorkingTypeId = PKId
    End Sub
    ''' <summary>
    ''' Without bClone the result is a new, empty WorkingType; with bClone that new object is passed
    ''' to the inherited Clone before being returned.
    ''' </summary>
    Public Overrides Overloads Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objWorkingType As New WorkingType
        If bClone Then
            Clone(objWorkingType)
        End If
        Return objWorkingType
    End Function
    ''' <summary>
    ''' Names the collection class that queries this table.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "WorkingTypes"
    End Function
#End Region

End Class
