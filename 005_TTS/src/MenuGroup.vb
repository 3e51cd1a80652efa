''' <summary>
''' Holds one tblMenuGroup row keyed by MenuGroupId, with Name and Description, a second pair ruName
''' and ruDescription, and an integer SequenceOrder, each defaulting to an empty string or 0. It
''' plugs into BaseRecord by setting the table and key names in its constructor, assigning the key
''' in SetId, producing copies in Copy and naming MenuGroups as its collection class. It also
''' implements iDeletable.
''' </summary>
Public Class MenuGroup : Inherits BaseRecord : Implements iDeletable
    Private m_gudMenuGroupId As Guid
    Private m_strName As String = ""
    Private m_strDescription As String = ""
    Private m_strruName As String = ""
    Private m_strruDescription As String = ""
    Private m_intSequenceOrder As Integer = 0

    Sub New()
        Me.m_strTableName = "tblMenuGroup"
        Me.m_strPrimaryFieldName = "MenuGroupId"
    End Sub

    Public Property MenuGroupId() As Guid
        Get
            Return Me.m_gudMenuGroupId
        End Get
        Set(value As Guid)
            Me.m_gudMenuGroupId = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return Me.m_strName
        End Get
        Set(value As String)
            Me.m_strName = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return Me.m_strDescription
        End Get
        Set(value As String)
            Me.m_strDescription = value
        End Set
    End Property
    Public Property ruName() As String
        Get
            Return Me.m_strruName
        End Get
        Set(value As String)
            Me.m_strruName = value
        End Set
    End Property
    Public Property ruDescription() As String
        Get
            Return Me.m_strruDescription
        End Get
        Set(value As String)
            Me.m_strruDescription = value
        End Set
    End Property
    Public Property SequenceOrder() As Integer
        Get
            Return Me.m_intSequenceOrder
        End Get
        Set(value As Integer)
            Me.m_intSequenceOrder = value
        End Set
    End Property

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.MenuGroupId = PKId
    End Sub
    ''' <summary>
    ''' Returns a new MenuGroup whose values are copied from this one by Clone only when bClone is
    ''' True; otherwise every property keeps its default.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objMenuGroup As New TTS.MenuGroup
        If bClone Then
            Me.Clone(objMenuGroup)
        End If
        Copy = objMenuGroup
    End Function
    Public Overrides Function GetTableLevelClassName() As String
        Return "MenuGroups"
    End Function

End Class
