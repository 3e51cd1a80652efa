Imports Encryption

''' <summary>
''' Summary of tblRoleFilePermission.
''' </summary>
Public Class RoleFilePermission
    Inherits BaseRecord

#Region "Member Variables"
    Private m_gudRoleFilePermissionId As Guid
    ''' <summary>
    ''' PermissionId and RoleFileId link one permission to one role-file row, which itself links a
    ''' role to a file.
    ''' </summary>
    Private m_gudPermissionId As Guid
    Private m_gudRoleFileId As Guid
    ''' <summary>
    ''' Caches filled on the first call of Permission() and RoleFile().
    ''' </summary>
    Private m_objPermission As Permission
    Private m_objRoleFile As RoleFile
#End Region

#Region "Properties"

    Public Property RoleFilePermissionId As Guid
        Get
            Return m_gudRoleFilePermissionId
        End Get

        Set(ByVal value As Guid)
            m_gudRoleFilePermissionId = value
        End Set
    End Property

    Public Property PermissionId As Guid
        Get
            Return m_gudPermissionId
        End Get

        Set(ByVal value As Guid)
            m_gudPermissionId = value
        End Set
    End Property

    Public Property RoleFileId As Guid
        Get
            Return m_gudRoleFileId
        End Get

        Set(ByVal value As Guid)
            m_gudRoleFileId = value
        End Set
    End Property

    ''' <summary>
    ''' Looks the permission up once through Permissions.GetById, keyed by PermissionId's string
    ''' form. A PermissionId assigned later is not reflected, because the cached object keeps being
    ''' returned.
    ''' </summary>
    Public Function Permission() As Permission
        If m_objPermission Is Nothing Then
            Dim objPermissions As New Permissions()
            m_objPermission = objPermissions.GetById(m_gudPermissionId.ToString())
        End If

        Return m_objPermission
    End Function

    ''' <summary>
    ''' Loads the linked RoleFile the same way. Its Role() and File() then lead on to the role and
    ''' file themselves.
    ''' </summary>
    Public Function RoleFile() As RoleFile
        If m_objRoleFile Is Nothing Then
            Dim objRoleFiles As New RoleFiles()
            m_objRoleFile = objRoleFiles.GetById(m_gudRoleFileId.ToString())
        End If

        Return m_objRoleFile
    End Function
#End Region

#Region "Methods"

    Public Sub New()
        MyBase.New
        ' Sets the table name tblRoleFilePermission and the key column RoleFilePermissionId.
        m_strTableName = "tblRoleFilePermission"
        m_strPrimaryFieldName = "RoleFilePermissionId"
    End Sub

    Public Overrides Sub SetId(ByVal PKId As Guid)
        RoleFilePermissionId = PKId
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Creates a fresh instance and passes it to the base Clone only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCloned As New RoleFilePermission()
        If bClone = True Then
            Clone(objCloned)
        End If

        Return objCloned
    End Function

    ''' <summary>
    ''' Returns the name of RoleFilePermissions, the BaseTable subclass that queries this table.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "RoleFilePermissions"
    End Function
#End Region

End Class
