' Maps one row of tblCostCenter: a Guid key plus an integer ID, code, name, sort order, status,
' audit fields and owning account. Each of the four related objects (status, creator, modifier and
' account) is fetched from its Guid on first access and cached in a field. Later changes to those
' Guid properties are therefore not reflected in an object already cached. Copy and SetId let
' generic code create instances and assign their keys.
Imports TTSL
Public Class CostCenter
    Inherits BaseRecord
    Dim m_gudCostCenterId As Guid
    ''' <summary>
    ''' ID is separate from the Guid CostCenterId key; SetId sets only the Guid.
    ''' </summary>
    Dim m_intID As Integer = 0
    Dim m_strCode As String = ""
    Dim m_strName As String = ""
    Dim m_intSortOrder As Integer = 0
    Dim m_gudStatusId As Guid
    ''' <summary>
    ''' All three dates start at a fixed early date instead of Date's default value.
    ''' </summary>
    Dim m_dtStatusChangeDate As Date = New DateTime(1900, 1, 1)
    Dim m_dtCreationDate As Date = New DateTime(1900, 1, 1)
    Dim m_gudCreatedById As Guid
    Dim m_dtModificationDate As Date = New DateTime(1900, 1, 1)
    Dim m_gudModifyById As Guid
    Dim m_gudAccountId As Guid
    ''' <summary>
    ''' Caches for the related-object functions below; Nothing means not yet loaded.
    ''' </summary>
    Dim m_objStatus As Status
    Dim m_objCreatedBy As Employee
    Dim m_objModifyBy As Employee
    Dim m_objAccount As Account


    Public Sub New()
        m_strTableName = "tblCostCenter"
        m_strPrimaryFieldName = "CostCenterId"
    End Sub

    Public Property CostCenterId() As Guid
        Get
            Return m_gudCostCenterId
        End Get
        Set(value As Guid)
            m_gudCostCenterId = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(value As Integer)
            m_intID = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return m_strCode
        End Get
        Set(value As String)
            m_strCode = value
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

    Public Property SortOrder() As Integer
        Get
            Return m_intSortOrder
        End Get
        Set(value As Integer)
            m_intSortOrder = value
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
    ''' Looks up the status through Utilities.GetStatus and keeps only the first result; if the list
    ''' is empty, the cache stays Nothing and the next call queries again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arlStatus As New ArrayList
            arlStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arlStatus.Count > 0 Then
                m_objStatus = arlStatus.Item(0)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Creator and modifier are loaded by their own Guids into separate caches, so each gets its
    ''' own Employee instance even when both Guids are equal.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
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

    ''' <summary>
    ''' Loads the account by AccountId on the first call and caches it, so later changes to
    ''' AccountId are not picked up.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        CostCenterId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new CostCenter; Clone runs on it only when bClone is True, otherwise every field
    ''' keeps its constructor default.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCostCenter As New CostCenter
        If bClone = True Then
            Clone(objCostCenter)
        End If
        Return objCostCenter
    End Function

    ''' <summary>
    ''' Returns the plural name "CostCenters" used for the table-level class of this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "CostCenters"
    End Function

End Class
