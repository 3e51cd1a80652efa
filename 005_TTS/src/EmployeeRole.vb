''' <summary>
''' Holds one link between an employee, a role and an account as four Guid keys for tblEmployeeRole,
''' keyed by EmployeeRoleId. It loads the linked Employee, Role and Account on first request through
''' the GetById method of each one's collection class. The overridden BaseRecord members assign the
''' key, duplicate the record, and name EmployeeRoles as its collection class.
''' </summary>
Public Class EmployeeRole
    Inherits BaseRecord
    Implements iDeletable
    Dim m_gudEmployeeRoleId As Guid
    Dim m_gudEmployeeId As Guid
    Dim m_gudRoleId As Guid
    Dim m_gudAccountId As Guid
    Dim m_objEmployee As Employee
    Dim m_objRole As Role
    Dim m_objAccount As Account
    Public Sub New()
        m_strTableName = "tblEmployeeRole"
        m_strPrimaryFieldName = "EmployeeRoleId"
    End Sub
    Public Property EmployeeRoleId As Guid
        Get
            Return m_gudEmployeeRoleId
        End Get
        Set(ByVal value As Guid)
            m_gudEmployeeRoleId = value
        End Set
    End Property
    Public Property EmployeeId As Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(ByVal value As Guid)
            m_gudEmployeeId = value
        End Set
    End Property
    Public Property RoleId As Guid
        Get
            Return m_gudRoleId
        End Get
        Set(ByVal value As Guid)
            m_gudRoleId = value
        End Set
    End Property
    Public Property AccountId As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded once and cached, so changing EmployeeId afterwards does not reload it; a Nothing
    ''' result from GetById is looked up again on the next call. Role and Account behave the same
    ''' way.
    ''' </summary>
    Public Function Employee() As Employee
        If (m_objEmployee Is Nothing) Then
            Dim objEmployees As New Employees
            m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString())
        End If
        Return m_objEmployee
    End Function
    Public Function Role() As Role
        If (m_objRole Is Nothing) Then
            Dim objRoles As New Roles
            m_objRole = objRoles.GetById(m_gudRoleId.ToString())
        End If
        Return m_objRole
    End Function
    Public Function Account() As Account
        If (m_objAccount Is Nothing) Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        Return m_objAccount
    End Function
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.EmployeeRoleId = PKId
    End Sub
    ''' <summary>
    ''' Without bClone this returns a blank EmployeeRole; only with bClone does Clone fill it from
    ''' this record.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objClone As New EmployeeRole
        If bClone Then
            Me.Clone(objClone)
        End If
        Return objClone
    End Function
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmployeeRoles"
    End Function
End Class
