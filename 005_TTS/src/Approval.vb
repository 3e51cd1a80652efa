' Entity for one row of tblApproval. Its properties mirror the table's columns, while Status,
' CreatedBy, ModifyBy and Account turn the stored Guid keys into related objects on first call and
' cache them. The constructor records the table and primary-key names in base-class fields, and
' SetId, Copy and GetTableLevelClassName are its overrides of BaseRecord.
Imports System
Imports System.Data.SqlClient
Public Class Approval
    Inherits BaseRecord
    Private m_gudApprovalId As System.Guid
    Private m_bIsTimeOff As Boolean = False
    Private m_strName As String = ""
    Private m_gudStatusId As System.Guid
    ''' <summary>
    ''' Dates start at 1 Jan 1900 until assigned, so an unsaved Approval carries that value rather
    ''' than DateTime.MinValue.
    ''' </summary>
    Private m_dtStatusChangeDate As System.DateTime = #1/1/1900#
    Private m_dtCreationDate As System.DateTime = #1/1/1900#
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As System.DateTime = #1/1/1900#
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid
    ''' <summary>
    ''' Caches filled by the lookup functions below. Each is loaded once and is not refreshed here
    ''' when its matching Id property changes later.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        ' Table and key names are stored in base-class fields for the data layer to use when it
        ' reads or writes this record.
        m_strTableName = "tblApproval"
        m_strPrimaryFieldName = "ApprovalId"
    End Sub

#Region "GetSet"
    Public Property ApprovalId() As System.Guid
        Get
            Return m_gudApprovalId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudApprovalId = Value
        End Set
    End Property
    Public Property IsTimeOff() As Boolean
        Get
            Return m_bIsTimeOff
        End Get
        Set(ByVal Value As Boolean)
            m_bIsTimeOff = Value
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
    Public Property CreationDate() As System.DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As System.DateTime)
            m_dtCreationDate = Value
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
    ''' Looks the status up with the stored StatusId through Utilities.GetStatus and keeps the first
    ''' result. When no status is found the field stays Nothing, so this returns Nothing and queries
    ''' again on the next call.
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
    ''' Loads the creating employee by id on the first call, then returns the cached object even if
    ''' CreatedById has since been changed.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim cEmployeesDB As Employees = New Employees
            m_objCreatedBy = cEmployeesDB.GetById(m_gudCreatedById.ToString)
        End If

        Return m_objCreatedBy
    End Function
    ''' <summary>
    ''' Same caching pattern as CreatedBy, keyed on ModifyById and kept in its own field.
    ''' </summary>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim cEmployeesDB As Employees = New Employees
            m_objModifyBy = cEmployeesDB.GetById(m_gudModifyById.ToString)
        End If

        Return m_objModifyBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim cAccountsDB As Accounts = New Accounts
            m_objAccount = cAccountsDB.GetById(m_gudAccountId.ToString)
        End If

        Return m_objAccount
    End Function
#End Region

    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.ApprovalId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False this returns a new, empty Approval. Only with bClone True is the new
    ''' object passed to the base Clone method.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim obj As New Approval()
        If bClone Then
            Clone(obj)
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Gives the name of the collection class that pairs with this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Approvals"
    End Function
End Class
