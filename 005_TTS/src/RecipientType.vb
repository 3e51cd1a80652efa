''' <summary>
''' Holds one recipient-type row, an id and a name, on top of BaseRecord. The constructor sets the
''' table and primary-key column names that the base class reads. SetId sends a generic key into
''' RecipientTypeId. Copy always creates a new blank instance, and passes it to the inherited Clone
''' only when bClone is True.
''' </summary>
Public Class RecipientType
    Inherits BaseRecord
#Region "Local Variables"

    Private m_gudRecipientTypeId As Guid

    Private m_strName As String = ""

#End Region    'End of Local Variables

#Region "Properties"

    Public Property RecipientTypeId() As Guid
        Get
            Return m_gudRecipientTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudRecipientTypeId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property

#End Region    'End of Properties

    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        RecipientTypeId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        Dim objRecipientType As New RecipientType()

        If bClone = True Then
            Clone(objRecipientType)
        End If

        Return objRecipientType
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "RecipientTypes"
    End Function

    Public Sub New()

        m_strTableName = "tblRecipientType"
        m_strPrimaryFieldName = "RecipientTypeId"
    End Sub
End Class
