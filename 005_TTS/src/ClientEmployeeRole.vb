Imports TTS
Namespace Global.TTS
''' <summary>
''' One row of tblClientEmployeeRole, linking a client employee to a role within an account.
''' </summary>
Public Class ClientEmployeeRole
    Inherits BaseRecord

    Private m_gudClientEmployeeRoleId As Guid
    ''' <summary>
    ''' This foreign key is read by ClientEmployee() below and matched by the two-argument
    ''' DeleteClientEmployeeRole in ClientEmployeeRoles.
    ''' </summary>
    Private m_gudClientEmployeeId As Guid
    Private m_gudRoleId As Guid
    Private m_gudAccountId As Guid

    Sub New()
        Me.m_strTableName = "tblClientEmployeeRole"
        Me.m_strPrimaryFieldName = "ClientEmployeeRoleId"
    End Sub

    Public Property ClientEmployeeRoleId() As Guid
        Get
            Return m_gudClientEmployeeRoleId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientEmployeeRoleId = Value
        End Set
    End Property

    Public Property ClientEmployeeId() As Guid
        Get
            Return m_gudClientEmployeeId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientEmployeeId = Value
        End Set
    End Property

    Public Property RoleId() As Guid
        Get
            Return m_gudRoleId
        End Get
        Set(ByVal Value As Guid)
            m_gudRoleId = Value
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
    ''' It loads once through ClientEmployees.GetById and keeps the result for the life of this
    ''' object. Changing ClientEmployeeId later does not reload it, and a Nothing result is not
    ''' cached, so the next call retries.
    ''' </summary>
    Private m_objClientEmployee As ClientEmployee
    Public Function ClientEmployee() As ClientEmployee
        If m_objClientEmployee Is Nothing Then
            Dim objClientEmployees As New TTS.ClientEmployees
            m_objClientEmployee = objClientEmployees.GetById(m_gudClientEmployeeId.ToString)
        End If
        Return m_objClientEmployee
    End Function

    Private m_objRole As Role
    Public Function Role() As Role
        If m_objRole Is Nothing Then
            Dim objRoles As New TTS.Roles
            m_objRole = objRoles.GetById(m_gudRoleId.ToString)
        End If
        Return m_objRole
    End Function

    Private m_objAccount As Account
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New TTS.Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.ClientEmployeeRoleId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False the result is a blank record for the same table. Only with True is the new
    ''' object handed to the inherited Clone along with this one.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewClientEmployeeRole As New TTS.ClientEmployeeRole
        If bClone Then
            Me.Clone(objNewClientEmployeeRole)
        End If
        Return objNewClientEmployeeRole
    End Function

    ''' <summary>
    ''' "ClientEmployeeRoles" is the table class in this namespace that queries and deletes these
    ''' rows.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "ClientEmployeeRoles"
    End Function

End Class
End Namespace
