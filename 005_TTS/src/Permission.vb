''' <summary>
''' Holds one permission row in memory (a Guid key, a name and a description) and overrides SetId,
''' Copy and GetTableLevelClassName from BaseRecord so the shared record code can work with it.
''' </summary>
Public Class Permission
    Inherits TTS.BaseRecord

    Dim m_gudPermissionId As System.Guid

    Dim m_strName As String = ""

    Dim m_strDescription As String = ""

    Sub New()
        MyBase.New()
        ' These assignments run after the base constructor, so the table and key field names set
        ' here replace anything the base class assigned.
        m_strTableName = "tblPermission"
        m_strPrimaryFieldName = "PermissionId"
    End Sub

    Property PermissionId() As System.Guid
        Get
            PermissionId = m_gudPermissionId
        End Get
        Set(Value As System.Guid)
            m_gudPermissionId = Value
        End Set
    End Property

    Property Name As String
        Get
            Name = m_strName
        End Get
        Set(Value As String)
            m_strName = Value
        End Set
    End Property

    Property Description As String
        Get
            Description = m_strDescription
        End Get
        Set(Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Overrides Sub SetId(PKId As Guid)
        Me.PermissionId = PKId
    End Sub

    ''' <summary>
    ''' Declared without As, so it returns Object and callers must cast. Clone runs only when bClone
    ''' is True; otherwise the caller gets a new Permission with default field values.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False)
        Dim objClone As New Permission
        If bClone Then
            Clone(objClone)
        End If

        Copy = objClone
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "Permissions"
    End Function

End Class
