' Maps one row of tblContact (name, email, phone number, message and creation date), plus a
' Contacts table class that only passes a new Contact to the BaseTable constructor.
Imports TTSL

Public Class Contact
    Inherits BaseRecord

    Dim m_gudContactId As Guid
    ''' <summary>
    ''' String fields start as empty strings, so the getters return "" rather than Nothing until a
    ''' value is assigned.
    ''' </summary>
    Dim m_strName As String = ""
    Dim m_strEmail As String = ""
    Dim m_strPhoneNo As String = ""
    Dim m_strMessage As String = ""
    ''' <summary>
    ''' The creation date starts at a fixed early date rather than Date's default value, until a
    ''' value is loaded or set.
    ''' </summary>
    Dim m_dtCreationDate As Date = New DateTime(1900, 1, 1)

    Public Sub New()
        m_strTableName = "tblContact"
        m_strPrimaryFieldName = "ContactId"
    End Sub

    Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
            m_dtCreationDate = Value
        End Set
    End Property

    Property ContactId() As System.Guid
        Get
            Return m_gudContactId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudContactId = Value
        End Set
    End Property

    Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Property Email() As String
        Get
            Return m_strEmail
        End Get
        Set(ByVal Value As String)
            m_strEmail = Value
        End Set
    End Property

    Property PhoneNo() As String
        Get
            Return m_strPhoneNo
        End Get
        Set(ByVal Value As String)
            m_strPhoneNo = Value
        End Set
    End Property

    Property Message() As String
        Get
            Return m_strMessage
        End Get
        Set(ByVal Value As String)
            m_strMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Routes the generic key assignment to ContactId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        ContactId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new Contact; Clone is called on it only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objContact As New Contact
        If bClone = True Then
            Clone(objContact)
        End If
        Return objContact
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "Contacts"
    End Function

End Class

Public Class Contacts
    Inherits BaseTable
    ''' <summary>
    ''' Passes a new Contact to the base constructor; the class adds no other members.
    ''' </summary>
    Sub New()
        MyBase.New(New Contact)
    End Sub
End Class
