''' <summary>
''' Holds one row of tblRoleMenuItem, keyed by RoleMenuItemId, that pairs a role with a menu item,
''' and lazily loads the linked MenuItem and Role through the MenuItems and Roles tables.
''' </summary>
Public Class RoleMenuItem
    Inherits BaseRecord

    Private m_gudRoleMenuItemId As Guid
    Private m_gudMenuItemId As Guid
    Private m_gudRoleId As Guid
    ''' <summary>
    ''' These are caches for MenuItem and Role; once filled they are not reloaded if the id
    ''' properties change.
    ''' </summary>
    Private m_objMenuItem As MenuItem
    Private m_objRole As Role
    Public Sub New()
        MyBase.New()
        m_strTableName = "tblRoleMenuItem"
        m_strPrimaryFieldName = "RoleMenuItemId"
    End Sub

    Public Property RoleMenuItemId() As Guid
        Get
            Return m_gudRoleMenuItemId
        End Get
        Set(ByVal Value As Guid)
            m_gudRoleMenuItemId = Value
        End Set
    End Property
    Public Property MenuItemId() As Guid
        Get
            Return m_gudMenuItemId
        End Get
        Set(ByVal Value As Guid)
            m_gudMenuItemId = Value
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

    ''' <summary>
    ''' Looks the menu item up by MenuItemId on the first call and returns the cached object after
    ''' that.
    ''' </summary>
    Public Function MenuItem() As MenuItem
        If m_objMenuItem Is Nothing Then
            Dim objMenuItem As New MenuItems
            m_objMenuItem = objMenuItem.GetById(m_gudMenuItemId.ToString)

        End If
        Return m_objMenuItem
    End Function
    ''' <summary>
    ''' Uses the same caching as MenuItem, keyed by RoleId.
    ''' </summary>
    Public Function Role() As Role
        If m_objRole Is Nothing Then
            Dim objRole As New Roles
            m_objRole = objRole.GetById(m_gudRoleId.ToString)

        End If
        Return m_objRole
    End Function
    Public Overrides Sub SetId(ByVal PKId As Guid)
        RoleMenuItemId = PKId
    End Sub
    ''' <summary>
    ''' Always returns a new RoleMenuItem; only when bClone is True is it passed to the base Clone.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Copy = New RoleMenuItem
        If bClone Then
            Clone(Copy)
        End If
    End Function

    ''' <summary>
    ''' Names the collection class, RoleMenuItems, that serves this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "RoleMenuItems"
    End Function

End Class
