''' <summary>
''' Record for one row of tblSortTaskBy, with a Guid key, Name and ruName. The constructor sets the
''' inherited table and key column names, SetId writes the key, and Copy builds a new instance that
''' Clone fills only when bClone is true. GetTableLevelClassName returns SortTaskBys as the matching
''' collection class name.
''' </summary>
Public Class SortTaskBy
    Inherits BaseRecord

    Private m_gudSortTaskById As Guid
    Public Property SortTaskById() As Guid
        Get
            Return m_gudSortTaskById
        End Get
        Set(ByVal Value As Guid)
            m_gudSortTaskById = Value
        End Set
    End Property

    Private m_strName As String = ""
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property
	
	Private m_strruName As String = ""
    Public Property ruName() As String
        Get
            Return m_strruName
        End Get
        Set(ByVal Value As String)
            m_strruName = Value
        End Set
    End Property

    Public Sub New()
        m_strTableName = "tblSortTaskBy"
        ' The key column name is what inherited code receives as the primary field of this table.
        m_strPrimaryFieldName = "SortTaskById"
    End Sub

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.SortTaskById = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objSortTaskBy As New SortTaskBy

        ' If bClone is false, the new instance keeps its default key and empty strings.
        If bClone Then
            Clone(objSortTaskBy)
        End If
        Return objSortTaskBy
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "SortTaskBys"
    End Function

End Class
