' Entity for one row of tblApprovalDetial. Each row holds an ApprovalId linking it to a parent
' Approval, an approval type, two employee keys and a SequenceOrder. The properties mirror the
' columns, and the functions named after related records resolve the stored Guid keys into
' Approval, ApprovalType, Employee, Status and Account objects on first call and cache them in
' private fields. The constructor sets the table and primary-key names, and SetId, Copy and
' GetTableLevelClassName override BaseRecord.
Imports System
Imports System.Data.SqlClient
Public Class ApprovalDetial
    Inherits BaseRecord
    Private m_gudApprovalDetialId As System.Guid
    Private m_gudApprovalId As System.Guid
    Private m_gudApprovalTypeId As System.Guid
    Private m_gudApprovalBySpecficEmployee As System.Guid
    Private m_gudApprovalbyClientEmployee As System.Guid
    ''' <summary>
    ''' Starts at 0 until set. Nothing in this class checks or sorts by it.
    ''' </summary>
    Private m_intSequenceOrder As Integer = 0
    Private m_gudStatusId As System.Guid
    ''' <summary>
    ''' Dates default to 1 Jan 1900 until assigned.
    ''' </summary>
    Private m_dtStatusChangeDate As System.DateTime = #1/1/1900#
    Private m_gudCreatedById As System.Guid
    Private m_dtCreationDate As System.DateTime = #1/1/1900#
    Private m_dtModificationDate As System.DateTime = #1/1/1900#
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid
    ''' <summary>
    ''' Lazy caches for the lookup functions below. Nothing here clears them, so changing an Id
    ''' property after a lookup leaves the previously loaded object in place.
    ''' </summary>
    Private m_objApproval As Approval
    Private m_objApprovalType As ApprovalType
    Private m_objApprovalBySpecficEmploy As Employee
    Private m_objApprovalbyClientEmploy As Employee
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        m_strTableName = "tblApprovalDetial"
        ' Table and key names are stored in base-class fields for the data layer to use with this
        ' record.
        m_strPrimaryFieldName = "ApprovalDetialId"
    End Sub

#Region "GetSet"
    Public Property ApprovalDetialId() As System.Guid
        Get
            Return m_gudApprovalDetialId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudApprovalDetialId = Value
        End Set
    End Property
    Public Property ApprovalId() As System.Guid
        Get
            Return m_gudApprovalId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudApprovalId = Value
        End Set
    End Property
    Public Property ApprovalTypeId() As System.Guid
        Get
            Return m_gudApprovalTypeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudApprovalTypeId = Value
        End Set
    End Property
    Public Property ApprovalBySpecficEmployee() As System.Guid
        Get
            Return m_gudApprovalBySpecficEmployee
        End Get
        Set(ByVal Value As System.Guid)
            m_gudApprovalBySpecficEmployee = Value
        End Set
    End Property
    Public Property ApprovalbyClientEmployee() As System.Guid
        Get
            Return m_gudApprovalbyClientEmployee
        End Get
        Set(ByVal Value As System.Guid)
            m_gudApprovalbyClientEmployee = Value
        End Set
    End Property
    Public Property SequenceOrder() As Integer
        Get
            Return m_intSequenceOrder
        End Get
        Set(ByVal Value As Integer)
            m_intSequenceOrder = Value
        End Set
    End Property
    Public Property StatusId() As System.Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudStatusId = Value
        End Set
    End Property
    Public Property StatusChangeDate() As System.DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property
    Public Property CreatedById() As System.Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudCreatedById = Value
        End Set
    End Property
    Public Property CreationDate() As System.DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtCreationDate = Value
        End Set
    End Property
    Public Property ModificationDate() As System.DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtModificationDate = Value
        End Set
    End Property
    Public Property ModifyById() As System.Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property
    Public Property AccountId() As System.Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property
    ''' <summary>
    ''' Fetches the parent Approval through Approvals.GetById using the stored ApprovalId, and
    ''' reuses that object on later calls.
    ''' </summary>
    Public Function Approval() As Approval
        If m_objApproval Is Nothing Then
            Dim cApprovalsDB As Approvals = New Approvals
            m_objApproval = cApprovalsDB.GetById(m_gudApprovalId.ToString)
        End If

        Return m_objApproval
    End Function
    ''' <summary>
    ''' Resolves ApprovalTypeId through ApprovalTypes.GetById, with the same load-once caching.
    ''' </summary>
    Public Function ApprovalType() As ApprovalType
        If m_objApprovalType Is Nothing Then
            Dim cApprovalTypesDB As ApprovalTypes = New ApprovalTypes
            m_objApprovalType = cApprovalTypesDB.GetById(m_gudApprovalTypeId.ToString)
        End If

        Return m_objApprovalType
    End Function
    ''' <summary>
    ''' The two employee lookups read different keys, ApprovalBySpecficEmployee and
    ''' ApprovalbyClientEmployee. Both go through Employees.GetById but keep separate caches, so
    ''' resolving one does not fill the other.
    ''' </summary>
    Public Function ApprovalBySpecficEmploy() As Employee
        If m_objApprovalBySpecficEmploy Is Nothing Then
            Dim cEmployeesDB As Employees = New Employees
            m_objApprovalBySpecficEmploy = cEmployeesDB.GetById(m_gudApprovalBySpecficEmployee.ToString)
        End If

        Return m_objApprovalBySpecficEmploy
    End Function
    Public Function ApprovalbyClientEmploy() As Employee
        If m_objApprovalbyClientEmploy Is Nothing Then
            Dim cEmployeesDB As Employees = New Employees
            m_objApprovalbyClientEmploy = cEmployeesDB.GetById(m_gudApprovalbyClientEmployee.ToString)
        End If

        Return m_objApprovalbyClientEmploy
    End Function
    ''' <summary>
    ''' Takes the first match from Utilities.GetStatus for the stored StatusId. If none is found,
    ''' the cache stays Nothing and the next call queries again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim aryStatus As New ArrayList
            aryStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False)
            If aryStatus.Count > 0 Then
                m_objStatus = aryStatus(0)
            End If
        End If
        Return m_objStatus
    End Function
    ''' <summary>
    ''' CreatedBy and ModifyBy each build an Employees collection only when their cache is empty, so
    ''' repeated calls cost one lookup each.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim cEmployeesDB As Employees = New Employees
            m_objCreatedBy = cEmployeesDB.GetById(m_gudCreatedById.ToString)
        End If

        Return m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim cEmployeesDB As Employees = New Employees
            m_objModifyBy = cEmployeesDB.GetById(m_gudModifyById.ToString)
        End If

        Return m_objModifyBy
    End Function
    ''' <summary>
    ''' Resolves AccountId through Accounts.GetById once and caches the result.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim cAccountsDB As Accounts = New Accounts
            m_objAccount = cAccountsDB.GetById(m_gudAccountId.ToString)
        End If

        Return m_objAccount
    End Function
#End Region

    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.ApprovalDetialId = PKId
    End Sub

    ''' <summary>
    ''' Returns a blank ApprovalDetial unless bClone is True, in which case the new object is passed
    ''' to the base Clone method.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim obj As New ApprovalDetial()
        If bClone Then
            Clone(obj)
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Gives the name of the collection class that pairs with this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ApprovalDetials"
    End Function
End Class
