''' <summary>
''' Holds one prefix row with a Guid key and two text values, Name and ruName. It sets its table and
''' key names in the constructor and overrides SetId, Copy and GetTableLevelClassName from
''' BaseRecord.
''' </summary>
Public Class Prefix
    Inherits TTS.BaseRecord

    Dim m_gudPrefixId As System.Guid

    Dim m_strName As String = ""
    Dim m_strruName As String = ""

    Sub New()
        MyBase.New()
        ' This runs after MyBase.New, so these names override any values the base constructor set.
        m_strTableName = "tblPrefix"
        m_strPrimaryFieldName = "PrefixId"
    End Sub

    Property PrefixId() As System.Guid
        Get
            PrefixId = m_gudPrefixId
        End Get
        Set(Value As System.Guid)
            m_gudPrefixId = Value
        End Set
    End Property

    Property Name As String
        Get
            Name = m_strName
        End Get
        Set(Value As String)
            m_strName = Value
        End Set
    End Property

    Property ruName As String
        Get
            ruName = m_strruName
        End Get
        Set(Value As String)
            m_strruName = Value
        End Set
    End Property

    Public Overrides Sub SetId(PKId As Guid)
        Me.PrefixId = PKId
    End Sub

    ''' <summary>
    ''' Returns Object. Fields are copied through Clone only when bClone is True; otherwise the
    ''' result is a blank Prefix.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False)
        Dim objClone As New Prefix
        If bClone Then
            Clone(objClone)
        End If

        Copy = objClone
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "Prefixs"
    End Function

End Class
