Public Class TSError

    Private m_nErrorId As Integer
    Private m_strTitle As String
    Private m_strFieldName As String
    Private m_strClassName As String
    Private m_strProvidedValue As String
    Private m_strDescription As String

    ''' <summary>
    ''' The Error Id coressponding to the Exception raised
    ''' </summary>
    Public Property ErrorId() As Integer
        Get
            ErrorId = m_nErrorId
        End Get
        Set(ByVal Value As Integer)
            m_nErrorId = Value
        End Set
    End Property

    ''' <summary>
    ''' A short description of the exception raised
    ''' </summary>
    Public Property Title() As String
        Get
            Title = m_strTitle
        End Get
        Set(ByVal Value As String)
            m_strTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' The Field Name in the Database table that beats the rules
    ''' </summary>
    Public Property FieldName() As String
        Get
            FieldName = m_strFieldName
        End Get
        Set(ByVal Value As String)
            m_strFieldName = Value
        End Set
    End Property

    ''' <summary>
    ''' The Class that raised the error
    ''' </summary>
    Public Property ClassName() As String
        Get
            ClassName = m_strClassName
        End Get
        Set(ByVal Value As String)
            m_strClassName = Value
        End Set
    End Property

    ''' <summary>
    ''' The Exact Value that is causing the validation to fail
    ''' </summary>
    Public Property ProvidedValue() As String
        Get
            ProvidedValue = m_strProvidedValue
        End Get
        Set(ByVal Value As String)
            m_strProvidedValue = Value
        End Set
    End Property

    ''' <summary>
    ''' A Detailed Description of the Exception raised
    ''' </summary>
    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Enumerator that holds the Error Ids corresponding to types of Error
    ''' </summary>
    Enum TSEnum
        UNKNOWN_ERROR = 1
        LENGTH_OVERFLOW = 2
        BLANK_VALUE = 3
        PROPERTY_MISSING = 4
        RECORD_NOT_FOUND = 5
        UNKNOWN_TAGNAME = 6
    End Enum

End Class
