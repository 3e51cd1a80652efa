''' <summary>
''' Holds a username, an account Guid and a password for one login as plain read-write properties;
''' both strings start empty and AccountId holds Guid.Empty until it is set.
''' </summary>
Public Class Authentication
    Private m_strUsername As String = ""
    Property Username() As String
        Get
            Return m_strUsername
        End Get
        Set(ByVal Value As String)
            m_strUsername = Value
        End Set
    End Property
    Private m_gudAccountId As Guid
    Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property
    Private m_strPassword As String = ""
    Property Password() As String
        Get
            Return m_strPassword
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
        End Set
    End Property
End Class
