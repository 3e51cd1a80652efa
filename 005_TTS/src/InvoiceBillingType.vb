Imports TTSL

''' <summary>
''' Record class for tblInvoiceBillingType, keyed by InvoiceBillingTypeId and holding two name
''' strings.
''' </summary>
Public Class InvoiceBillingType
    Inherits BaseRecord

#Region "InvoiceBillingType-declaration"

    Private m_gudInvoiceBillingTypeId As Guid
    ''' <summary>
    ''' Both names start as empty strings rather than Nothing.
    ''' </summary>
    Private m_strName As String = ""
    Private m_strruName As String = ""

#End Region

#Region "InvoiceBillingType-function region"

    ''' <summary>
    ''' Fills the inherited table and key column names after MyBase.New returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.m_strTableName = "tblInvoiceBillingType"
        Me.m_strPrimaryFieldName = "InvoiceBillingTypeId"
    End Sub

    Public Property InvoiceBillingTypeId() As Guid
        Get
            InvoiceBillingTypeId = m_gudInvoiceBillingTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudInvoiceBillingTypeId = Value
        End Set
    End Property

#End Region

#Region "InvoiceBillingType-property region"

    Public Property Name() As String
        Get
            Name = m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property ruName() As String
        Get
            ruName = m_strruName
        End Get
        Set(ByVal Value As String)
            m_strruName = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the given key into InvoiceBillingTypeId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.InvoiceBillingTypeId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new instance, passed through the inherited Clone only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim o As New InvoiceBillingType
        If bClone = True Then
            Clone(o)
        End If
        Return o
    End Function

#End Region

#Region "InvoiceBillingType-exist-function"

    ''' <summary>
    ''' Returns the fixed name "InvoiceBillingTypes".
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "InvoiceBillingTypes"
    End Function

#End Region

End Class
