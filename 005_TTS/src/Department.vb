Imports System.Data.SqlClient
Imports TTSL
''' <summary>
''' A department record whose fields hold one row's columns, with related Status, Employee and
''' Account objects loaded on first use.
''' </summary>
Public Class Department
    Inherits BaseRecord
    Private m_gudDepartmentId As Guid
    Private m_intID As Integer = 0
    Private m_strCode As String = ""
    Private m_strName As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' All three date fields start from the same fixed tick count, so a new record holds that value
    ''' until it is set.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = New Date(599266080000000000)
    Private m_dtCreationDate As Date = New Date(599266080000000000)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = New Date(599266080000000000)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' These cached related objects stay Nothing until their accessor first loads them.
    ''' </summary>
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    ''' <summary>
    ''' Sets the table and key column names kept in base class fields, so base class SQL targets
    ''' tblDepartment by DepartmentId.
    ''' </summary>
    Public Sub New()
        m_strTableName = "tblDepartment"
        m_strPrimaryFieldName = "DepartmentId"
    End Sub
    ''' <summary>
    ''' The primary key, which the base class also assigns through SetId.
    ''' </summary>
    Public Property DepartmentId() As Guid
        Get
            Return m_gudDepartmentId
        End Get
        Set(ByVal Value As Guid)
            m_gudDepartmentId = Value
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
    ''' Loads the status on first call by looking up the StatusId string with Utilities.GetStatus
    ''' and keeping the first match. If the list is empty, the cache stays Nothing and the lookup
    ''' runs again on the next call. Changing StatusId later does not clear an already cached
    ''' object.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim StatusList As New ArrayList
            StatusList = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If StatusList.Count > 0 Then
                m_objStatus = StatusList(0)
            End If
        End If
        Return m_objStatus
    End Function
    ''' <summary>
    ''' Fetched once through Employees.GetById and then cached. Setting CreatedById afterwards
    ''' leaves the old Employee in place.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim Employees As New Employees
            m_objCreatedBy = Employees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function
    ''' <summary>
    ''' Same caching as CreatedBy, keyed on ModifyById.
    ''' </summary>
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim Employees As New Employees
            m_objModifyBy = Employees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function
    ''' <summary>
    ''' Same caching, keyed on AccountId and loaded through Accounts.GetById.
    ''' </summary>
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim Accounts As New Accounts
            m_objAccount = Accounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets the base class hand a new key to this record, storing it as DepartmentId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        DepartmentId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a fresh Department. Clone fills it only when bClone is True; otherwise the
    ''' copy holds just the constructor defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim retObj As New Department
        If bClone Then
            Clone(retObj)
        End If
        Return retObj
    End Function

    ''' <summary>
    ''' Names the table-level class for this record, following the same pairing as Currency and
    ''' Currencys.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Departments"
    End Function

End Class
