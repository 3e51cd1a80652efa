' Describes one row of tblCurrency, keyed by CurrencyId, as a BaseRecord with a name, a ruName and
' a symbol. Its overrides let the record machinery set the key through SetId and duplicate the
' record through Copy. GetTableLevelClassName supplies the name "Currencys".
Imports TTSL

Public Class Currency
    Inherits BaseRecord

    Private m_gudCurrencyId As Guid
    Private m_strName As String = ""
    Private m_strruName As String = ""
    Private m_strSymbol As String = ""

    Public Sub New()

        MyBase.New()

        Me.m_strTableName = "tblCurrency"
        Me.m_strPrimaryFieldName = "CurrencyId"
    End Sub

    Public Property CurrencyId() As Guid
        Get
            Return m_gudCurrencyId
        End Get
        Set(ByVal value As Guid)
            m_gudCurrencyId = value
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

    Public Property ruName() As String
        Get
            Return m_strruName
        End Get
        Set(ByVal value As String)
            m_strruName = value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return m_strSymbol
        End Get
        Set(ByVal value As String)
            m_strSymbol = value
        End Set
    End Property

    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.CurrencyId = PKId
    End Sub
    ''' <summary>
    ''' Without bClone the result is a blank Currency; with it, the new object is passed to the
    ''' inherited Clone before it is returned.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewCurrency As New Currency
        If bClone Then
            Me.Clone(objNewCurrency)
        End If
        Return objNewCurrency
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "Currencys"
    End Function
End Class
