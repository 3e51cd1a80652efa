' Holds one row of tblFeatureAccount, which pairs a FeatureId with an AccountId under its own key,
' FeatureAccountId. The Feature and Account methods load the related records on first call through
' the Features and Accounts table classes. They keep the loaded records in private fields for
' later calls.
Imports TTS
Namespace Global.TTS
Public Class FeatureAccount
    Inherits BaseRecord

    Private m_gudFeatureAccountId As Guid
    Private m_gudFeatureId As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' These two fields are caches filled by Feature() and Account(); each stays Nothing until
    ''' first requested.
    ''' </summary>
    Private m_objFeature As Feature
    Private m_objAccount As Account


    Public Sub New()
        Me.m_strTableName = "tblFeatureAccount"
        Me.m_strPrimaryFieldName = "FeatureAccountId"
    End Sub

    Public Property FeatureAccountId() As Guid
        Get
            Return Me.m_gudFeatureAccountId
        End Get
        Set(ByVal Value As Guid)
            Me.m_gudFeatureAccountId = Value
        End Set
    End Property

    Public Property FeatureId() As Guid
        Get
            Return Me.m_gudFeatureId
        End Get
        Set(ByVal Value As Guid)
            Me.m_gudFeatureId = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            Return Me.m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            Me.m_gudAccountId = Value
        End Set
    End Property


    ''' <summary>
    ''' Looks up the feature by the string form of m_gudFeatureId. Once loaded, the same object is
    ''' returned again even if FeatureId is set later; if the lookup yields Nothing, the next call
    ''' queries again.
    ''' </summary>
    Public Function Feature() As Feature
        If Me.M_objFeature Is Nothing Then
            Dim objFeature As Features = New Features
            Me.M_objFeature = objFeature.GetById(Me.m_gudFeatureId.ToString)
        End If
        Return Me.M_objFeature
    End Function

    ''' <summary>
    ''' Works like Feature(), keyed on m_gudAccountId and cached in m_objAccount.
    ''' </summary>
    Public Function Account() As Account
        If Me.M_objAccount Is Nothing Then
            Dim objAccount As Accounts = New Accounts
            Me.M_objAccount = objAccount.GetById(Me.m_gudAccountId.ToString)
        End If
        Return Me.M_objAccount
    End Function

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.FeatureAccountId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new FeatureAccount, filled from this one through Clone only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objFeatureAccount As FeatureAccount

        objFeatureAccount = New FeatureAccount
        If bClone Then Me.Clone(objFeatureAccount)

        Return objFeatureAccount
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "FeatureAccounts"
    End Function

End Class
End Namespace
