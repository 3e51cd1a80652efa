Public Class ColumnAttribute
    Private m_strColumnName As String = ""
    Private m_nColumnLength As Integer = 0
    Private m_nNullAllowed As Integer = 0

    ''' <summary>
    ''' Name of the DataBase Column
    ''' </summary>
    Public Property ColumnName() As String
        Get
            ColumnName = m_strColumnName
        End Get
        Set(ByVal Value As String)
            m_strColumnName = Value
        End Set
    End Property

    ''' <summary>
    ''' Length of the DataBase Column
    ''' </summary>
    Public Property ColumnLength() As Integer
        Get
            ColumnLength = m_nColumnLength
        End Get
        Set(ByVal Value As Integer)
            m_nColumnLength = Value
        End Set
    End Property

    ''' <summary>
    ''' 1-allowed 0-not allowed
    ''' </summary>
    Public Property NullAllowed() As Integer
        Get
            NullAllowed = m_nNullAllowed
        End Get
        Set(ByVal Value As Integer)
            m_nNullAllowed = Value
        End Set
    End Property
End Class
