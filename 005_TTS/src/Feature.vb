' Describes one row of tblFeature, keyed by the Guid FeatureId and carrying a Name, for use
' through the base record class.
Imports TTS
Namespace Global.TTS
Public Class Feature
    Inherits BaseRecord

    Private m_gudFeatureId As Guid
    Private m_strName As String = ""

    Public Sub New()
        Me.m_strTableName = "tblFeature"
        Me.m_strPrimaryFieldName = "FeatureId"
    End Sub

    Public Property FeatureId() As Guid
        Get
            Return Me.m_gudFeatureId
        End Get
        Set(ByVal Value As Guid)
            Me.m_gudFeatureId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.m_strName
        End Get
        Set(ByVal Value As String)
            Me.m_strName = Value
        End Set
    End Property

    ''' <summary>
    ''' Routes the base class's generic primary key into FeatureId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.FeatureId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new Feature; current values are copied into it through Clone only when bClone is
    ''' True, otherwise it stays blank.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objFeature As Feature

        objFeature = New Feature
        If bClone Then Me.Clone(objFeature)

        Return objFeature
    End Function

    ''' <summary>
    ''' Names Features as the table-level class paired with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Features"
    End Function

End Class
End Namespace
