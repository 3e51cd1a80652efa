''' <summary>
''' Record type for a project billing type, holding an id and a name. It tells BaseRecord its table,
''' primary key field and table-level class name.
''' </summary>
Public Class ProjectBillingType
    Inherits BaseRecord

    Private m_gudProjectBillingTypeId As Guid
    Private m_strName As [String] = ""


    Public Sub New()
        ' BaseRecord uses these names for this record's table and primary key column.
        m_strTableName = "tblProjectBillingType"
        m_strPrimaryFieldName = "ProjectBillingTypeId"
    End Sub


    Public Property ProjectBillingTypeId() As Guid
        Get
            Return m_gudProjectBillingTypeId
        End Get
        Set(value As Guid)
            m_gudProjectBillingTypeId = value
        End Set
    End Property
    Public Property Name() As [String]
        Get
            Return m_strName
        End Get
        Set(ByVal Value As [String])
            m_strName = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the GUID primary key through the ProjectBillingTypeId property.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ProjectBillingTypeId = PKId
    End Sub


    ''' <summary>
    ''' Always returns a new instance. Field values are copied through Clone only when bClone is
    ''' True; otherwise the copy keeps its defaults.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objDes As New ProjectBillingType
        If bClone Then Clone(objDes)
        Return objDes
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "ProjectBillingTypes"
    End Function

End Class
