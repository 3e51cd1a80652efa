''' <summary>
''' Record types for tblBilling and tblBillingCategory, each a Guid key plus a Name. Each
''' constructor stores its table and primary-key field names, SetId routes a key into the matching
''' Id property, Copy returns a fresh instance that Clone fills only on request, and
''' GetTableLevelClassName gives the plural collection class name.
''' </summary>
Public Class Billing
    Inherits BaseRecord
    Private m_gudBillingId As Guid
    Private m_strName As String = ""
    Sub New()
        m_strTableName = "tblBilling"
        m_strPrimaryFieldName = "BillingId"
    End Sub
    Property BillingId() As Guid
        Get
            Return m_gudBillingId
        End Get
        Set(ByVal Value As Guid)
            m_gudBillingId = Value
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
    Overrides Sub SetId(ByVal PKId As System.Guid)
        BillingId = PKId
    End Sub
    ''' <summary>
    ''' A False bClone yields a blank Billing, not a copy of this record's values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim cloned As Billing
        cloned = New Billing
        If bClone Then
            Clone(cloned)
        End If
        Return cloned
    End Function
    Overrides Function GetTableLevelClassName() As String
        Return "Billings"
    End Function
End Class
''' <summary>
''' Same shape as Billing, bound to tblBillingCategory with BillingCategoryId as its key.
''' </summary>
Public Class BillingCategory
    Inherits BaseRecord
    Private m_gudBillingCategoryId As Guid
    Private m_strName As String = ""
    Sub New()
        m_strTableName = "tblBillingCategory"
        m_strPrimaryFieldName = "BillingCategoryId"
    End Sub
    Property BillingCategoryId() As Guid
        Get
            Return m_gudBillingCategoryId
        End Get
        Set(ByVal Value As Guid)
            m_gudBillingCategoryId = Value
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
    Overrides Sub SetId(ByVal PKId As System.Guid)
        BillingCategoryId = PKId
    End Sub
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim cloned As BillingCategory
        cloned = New BillingCategory
        If bClone Then
            Clone(cloned)
        End If
        Return cloned
    End Function
    ''' <summary>
    ''' Returns the collection class name exactly as spelled here, BillingCategorys.
    ''' </summary>
    Overrides Function GetTableLevelClassName() As String
        Return "BillingCategorys"
    End Function
End Class
