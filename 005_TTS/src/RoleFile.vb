Imports Encryption

''' <summary>
''' Summary of tblRoleFile.
''' </summary>
Public Class RoleFile
    Inherits BaseRecord

#Region "Member Variables"
    Private m_gudRoleFileId As Guid
    ''' <summary>
    ''' RoleId and FileId are the foreign keys that Role() and File() resolve into objects.
    ''' </summary>
    Private m_gudRoleId As Guid
    Private m_gudFileId As Guid
    ''' <summary>
    ''' Caches for Role() and File(); each is filled on first use.
    ''' </summary>
    Private m_objRole As Role
    Private m_objFile As File
#End Region

#Region "Properties"

    Public Property RoleFileId As Guid
        Get
            Return m_gudRoleFileId
        End Get

        Set(ByVal value As Guid)
            m_gudRoleFileId = value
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

    Public Property FileId As Guid
        Get
            Return m_gudFileId
        End Get

        Set(ByVal value As Guid)
            m_gudFileId = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the role once through Roles.GetById, using RoleId's string form, and then keeps
    ''' returning that object. Changing RoleId afterwards does not reload it. If the lookup gives
    ''' Nothing, the next call queries again.
    ''' </summary>
    Public Function Role() As Role
        If m_objRole Is Nothing Then
            Dim objRoles As New Roles()
            m_objRole = objRoles.GetById(m_gudRoleId.ToString())
        End If

        Return m_objRole
    End Function

    ''' <summary>
    ''' Follows the same lazy pattern for the file through Files.GetById, keyed by FileId. The
    ''' cached file also ignores later FileId changes.
    ''' </summary>
    Public Function File() As File
        If m_objFile Is Nothing Then
            Dim objFiles As New Files()
            m_objFile = objFiles.GetById(m_gudFileId.ToString())
        End If

        Return m_objFile
    End Function
#End Region

#Region "Methods"

    Public Sub New()
        MyBase.New
        ' Sets the table name tblRoleFile and the key column RoleFileId.
        m_strTableName = "tblRoleFile"
        m_strPrimaryFieldName = "RoleFileId"
    End Sub

    Public Overrides Sub SetId(ByVal PKId As Guid)
        RoleFileId = PKId
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns a new RoleFile, passed to the base Clone only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCloned As New RoleFile()
        If bClone = True Then
            Clone(objCloned)
        End If

        Return objCloned
    End Function

    ''' <summary>
    ''' Returns RoleFiles, the collection class that RoleFilePermission.RoleFile uses for lookups.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "RoleFiles"
    End Function
#End Region

End Class
