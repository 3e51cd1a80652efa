''' <summary>
''' Holds one sent mail row for tblSentMail, keyed by SentMailId: subject, body, recipient and
''' recipient type keys, an email address list, an all-users flag, the send time and an account key.
''' RecipientType loads the related record on demand through RecipientTypes.GetById and caches it.
''' SetId and Copy let the inherited record code set the key and create new instances, and
''' GetTableLevelClassName names SentMails as the collection class.
''' </summary>
Public Class SentMail
    Inherits BaseRecord

    Private m_gudSentMailId As Guid
    Private m_gudRecipientId As Guid
    Private m_gudRecipientTypeId As Guid
    Private m_strSubject As String = ""
    Private m_strBody As String = ""
    ''' <summary>
    ''' 1/1/1900 marks an unset send time, and the search methods in SentMails use the same value to
    ''' mean no date filter.
    ''' </summary>
    Private m_dtSentDateTime As DateTime = #1/1/1900#
    Private m_bSentToAllUsers As Boolean = False
    Private m_strEmailAddresses As String = ""
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' Cache for RecipientType; it stays Nothing until the first request.
    ''' </summary>
    Private m_objRecipientType As RecipientType
    
  
    Public Sub New()
        m_strTableName = "tblSentMail"
        m_strPrimaryFieldName = "SentMailId"
    End Sub
    Public Property SentMailId() As Guid
        Get
            Return m_gudSentMailId
        End Get
        Set(ByVal value As Guid)
            m_gudSentMailId = value

        End Set
    End Property
    Public Property RecipientId() As Guid
        Get
            Return m_gudRecipientId
        End Get
        Set(ByVal value As Guid)
            m_gudRecipientId = value

        End Set
    End Property
    Public Property RecipientTypeId() As Guid
        Get
            Return m_gudRecipientTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudRecipientTypeId = value

        End Set
    End Property
    Public Property Subject() As String
        Get
            Return m_strSubject
        End Get
        Set(ByVal value As String)
            m_strSubject = value

        End Set
    End Property
    Public Property Body() As String
        Get
            Return m_strBody
        End Get
        Set(ByVal value As String)
            m_strBody = value

        End Set
    End Property
   
    Public Property SentDateTime() As DateTime
        Get
            Return m_dtSentDateTime
        End Get
        Set(ByVal value As DateTime)
            m_dtSentDateTime = value

        End Set
    End Property
    Public Property SentToAllUsers() As Boolean
        Get
            Return m_bSentToAllUsers
        End Get
        Set(ByVal value As Boolean)
            m_bSentToAllUsers = value

        End Set
    End Property
    Public Property EmailAddresses() As String
        Get
            Return m_strEmailAddresses
        End Get
        Set(ByVal value As String)
            m_strEmailAddresses = value

        End Set
    End Property
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value

        End Set
    End Property

    Public Function RecipientType() As RecipientType

        ' The lookup runs only while the cache is empty. Changing RecipientTypeId afterwards does
        ' not refresh it, and a lookup that returns Nothing is tried again on the next call.
        If m_objRecipientType Is Nothing Then
            Dim objRecipientTypes As New RecipientTypes
            m_objRecipientType = objRecipientTypes.GetById(m_gudRecipientTypeId.ToString)
        End If

        Return m_objRecipientType
    End Function

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.SentMailId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        Copy = New SentMail()
        If bClone Then
            Me.Clone(Copy)
        End If


    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "SentMails"
    End Function

End Class
