''' <summary>
''' Record for one row of tblShowTimeOffTypesBy, holding a Guid key, Name and ruName. The
''' constructor sets the inherited table and key names, SetId stores the key, and Copy returns a new
''' instance that is cloned into only on request. GetTableLevelClassName returns
''' ShowTimeOffTypesBys, the collection class that queries through this record.
''' </summary>
Public Class ShowTimeOffTypesBy
    Inherits BaseRecord

    Private m_gudShowTimeOffTypesById As Guid
    Public Property ShowTimeOffTypesById() As Guid
        Get
            Return m_gudShowTimeOffTypesById
        End Get
        Set(ByVal Value As Guid)
            m_gudShowTimeOffTypesById = Value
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
        m_strTableName = "tblShowTimeOffTypesBy"
        ' This key name must match the literal column ShowTimeOffTypesBys uses in its id filter.
        m_strPrimaryFieldName = "ShowTimeOffTypesById"
    End Sub

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.ShowTimeOffTypesById = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objShowTimeOffTypesBy As New ShowTimeOffTypesBy

        ' Without bClone, Copy returns an instance with default values only.
        If bClone Then
            Clone(objShowTimeOffTypesBy)
        End If
        Return objShowTimeOffTypesBy
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "ShowTimeOffTypesBys"
    End Function

End Class
