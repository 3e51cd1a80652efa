''' <summary>
''' Holds one row of tblProjectRoleBillingRateHistory: a billing rate and an employee rate tied to a
''' project, project role and work type, with a start and end date, a status and audit keys.
''' ProjectId, ProjectRoleId and WorkTypeId are kept only as Guid keys with no lookup here. Status,
''' CreatedBy, ModifyBy and Account resolve their keys by querying on first call and caching the
''' result. SetId routes the base record's key into ProjectRoleBillingRateHistoryId, and Copy
''' returns a new instance that is filled only when cloning is requested.
''' </summary>
Public Class ProjectRoleBillingRateHistory
    Inherits BaseRecord
    
    Private m_gudProjectRoleBillingRateHistoryId As Guid
    Private m_gudWorkTypeId As Guid
    Private m_gudProjectId As Guid
    Private m_gudProjectRoleId As Guid
    ''' <summary>
    ''' Both rates default to zero, and the setters take any Decimal as given, with no sign or range
    ''' check.
    ''' </summary>
    Private m_dcBillingRate As Decimal = 0
    Private m_dcEmployeeRate As Decimal = 0
    ''' <summary>
    ''' StartDate and EnadDate share the same fixed default and are stored independently; nothing
    ''' here keeps the start before the end.
    ''' </summary>
    Private m_dtStartDate As Date = New Date(1900, 1, 1)
    Private m_dtEnadDate As Date = New Date(1900, 1, 1)
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = New Date(1900, 1, 1)
    Private m_dtCreationDate As Date = New Date(1900, 1, 1)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = New Date(1900, 1, 1)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Lookup caches; each stays Nothing until its function gets a result, and none is cleared when
    ''' its Id property changes.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    ''' <summary>
    ''' Sets the inherited table and key-column names; SetId stores the key in
    ''' ProjectRoleBillingRateHistoryId, the property that matches this key-column name.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_strTableName = "tblProjectRoleBillingRateHistory"
        m_strPrimaryFieldName = "ProjectRoleBillingRateHistoryId"
    End Sub

    Public Property ProjectRoleBillingRateHistoryId() As Guid
        Get
            Return m_gudProjectRoleBillingRateHistoryId
        End Get
        Set(value As Guid)
            m_gudProjectRoleBillingRateHistoryId = value
        End Set
    End Property

    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(value As Guid)
            m_gudProjectId = value
        End Set
    End Property

    Public Property ProjectRoleId() As Guid
        Get
            Return m_gudProjectRoleId
        End Get
        Set(value As Guid)
            m_gudProjectRoleId = value
        End Set
    End Property

    Public Property WorkTypeId() As Guid
        Get
            Return m_gudWorkTypeId
        End Get
        Set(value As Guid)
            m_gudWorkTypeId = value
        End Set
    End Property

    Public Property BillingRate() As Decimal
        Get
            Return m_dcBillingRate
        End Get
        Set(value As Decimal)
            m_dcBillingRate = value
        End Set
    End Property

    Public Property EmployeeRate() As Decimal
        Get
            Return m_dcEmployeeRate
        End Get
        Set(value As Decimal)
            m_dcEmployeeRate = value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return m_dtStartDate
        End Get
        Set(value As Date)
            m_dtStartDate = value
        End Set
    End Property

    Public Property EnadDate() As Date
        Get
            Return m_dtEnadDate
        End Get
        Set(value As Date)
            m_dtEnadDate = value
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
    ''' Queries by StatusId only while the cache is Nothing and keeps the first list item. If the
    ''' list is empty, Nothing is returned and the next call queries again. Once filled, the cached
    ''' status is returned even if StatusId is later changed.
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
    ''' Fetches the creating employee by CreatedById once; a Nothing result is not cached, so every
    ''' later call repeats the fetch.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString), Employee)
        End If
        Return (m_objCreatedBy)
    End Function

    ''' <summary>
    ''' Same pattern keyed on ModifyById; it keeps its own cache, separate from CreatedBy's, even
    ''' when both keys name the same employee.
    ''' </summary>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString), Employee)
        End If
        Return (m_objModifyBy)
    End Function

    ''' <summary>
    ''' Resolves AccountId through a new Accounts object on first call and reuses the cached Account
    ''' afterwards.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return (m_objAccount)
    End Function

    ''' <summary>
    ''' Lets base-class code assign the primary key without knowing this type's property name.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ProjectRoleBillingRateHistoryId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new instance with default fields, including zero rates; only when bClone is
    ''' True is it passed to the inherited Clone.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objProjectRoleBillingRateHistory As New ProjectRoleBillingRateHistory

        If bClone Then Clone(objProjectRoleBillingRateHistory)

        Return objProjectRoleBillingRateHistory
    End Function

    ''' <summary>
    ''' Returns a fixed string, not one derived from the type, so renaming the class leaves this
    ''' value unchanged.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ProjectRoleBillingRateHistorys"
    End Function

End Class
