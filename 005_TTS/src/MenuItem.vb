Imports TTSL

''' <summary>
''' One row of tblMenuItem. It links an item to its menu group, its file and an optional parent
''' item.
''' </summary>
Public Class MenuItem
    Inherits BaseRecord

    Private m_gudMenuItemId As Guid
    Private m_strName As String = ""
    Private m_strDescription As String = ""
    Private m_intSequenceOrder As Integer = 0
    Private m_gudMenuGroupId As Guid
    Private m_gudFileId As Guid
    Private m_gudParentMenuItemId As Guid

    Private m_strruName As String = ""
    Private m_strruDescription As String = ""

    'Member Variable For Many to One Fields
    Private m_objMenuGroup As MenuGroup
    Private m_objFile As File

    'Constructor
    Public Sub New()
        ' These must match the tblMenuItem table and MenuItemId column that the menu group
        ' queries also select through.
        m_strTableName = "tblMenuItem"
        m_strPrimaryFieldName = "MenuItemId"
    End Sub

    '<doc>
    ' Gets or Sets MenuItemId.Uniqueidentifier
    '</doc>
    Public Property MenuItemId() As Guid
        Get
            MenuItemId = m_gudMenuItemId
        End Get
        Set(ByVal Value As Guid)
            m_gudMenuItemId = Value
        End Set
    End Property

    '<doc>
    ' Gets or Sets ruName.String
    '</doc>
    Public Property ruName() As String
        Get
            ruName = m_strruName
        End Get
        Set(ByVal Value As String)
            m_strruName = Value
        End Set
    End Property

    '<doc>
    ' Gets or Sets ruDescription.String
    '</doc>
    Public Property ruDescription() As String
        Get
            ruDescription = m_strruDescription
        End Get
        Set(ByVal Value As String)
            m_strruDescription = Value
        End Set
    End Property


    '<doc>
    ' Gets or Sets ParentMenuItemId.Uniqueidentifier
    '</doc>
    Public Property ParentMenuItemId() As Guid
        Get
            ParentMenuItemId = m_gudParentMenuItemId
        End Get
        Set(ByVal Value As Guid)
            m_gudParentMenuItemId = Value
        End Set
    End Property

    '<doc>
    ' Gets or Sets Name.String
    '</doc>
    Public Property Name() As String
        Get
            Name = m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    '<doc>
    ' Gets or Sets Description.String
    '</doc>
    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    '<doc>
    ' Gets or Sets SequenceOrder.
    '</doc>
    Public Property SequenceOrder() As Integer
        Get
            SequenceOrder = m_intSequenceOrder
        End Get
        Set(ByVal Value As Integer)
            m_intSequenceOrder = Value
        End Set
    End Property

    '<doc>
    ' Gets or Sets MenuGroupId.Uniqueidentifier
    '</doc>
    Public Property MenuGroupId() As Guid
        Get
            MenuGroupId = m_gudMenuGroupId
        End Get
        Set(ByVal Value As Guid)
            m_gudMenuGroupId = Value
        End Set
    End Property

    '<doc>
    ' Gets or Sets FileId.Uniqueidentifier
    '</doc>
    Public Property FileId() As Guid
        Get
            FileId = m_gudFileId
        End Get
        Set(ByVal Value As Guid)
            m_gudFileId = Value
        End Set
    End Property

    '<doc>
    ' Returns the associated MenuGroup
    '</doc>
    Public Function MenuGroup() As MenuGroup
        ' Loaded once. If MenuGroupId changes later, the cached group is not reloaded.
        If m_objMenuGroup Is Nothing Then
            Dim ctlMenuGroup As New MenuGroups
            m_objMenuGroup = ctlMenuGroup.GetById(m_gudMenuGroupId.ToString)
        End If
        MenuGroup = m_objMenuGroup
    End Function

    '<doc>
    ' Returns the associated File
    '</doc>
    Public Function File() As File
        ' Loaded once. If FileId changes later, the cached file is not reloaded.
        If m_objFile Is Nothing Then
            Dim ctlFile As New Files
            m_objFile = ctlFile.GetById(m_gudFileId.ToString)
        End If
        File = m_objFile
    End Function

    ''' <summary>
    ''' Assigns the primary key through MenuItemId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.MenuItemId = PKId
    End Sub

    '<doc>
    'Returns a new instance of the current class.
    'If bClone is true, populate it with the properties of the current object.
    '</doc>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        ' Without bClone, the result is a new MenuItem with default values.
        Dim objNew As New MenuItem
        If bClone Then
            Clone(objNew)
        End If
        Copy = objNew
    End Function

    '<doc>
    'Returns the table's class name
    '</doc>
    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "MenuItems"
    End Function

End Class
