''' <summary>
''' Maps one row of tblPageSize, a Guid key and an integer Size, onto typed properties. SetId, Copy
''' and GetTableLevelClassName override BaseRecord members: they route a key into PageSizeId, give
''' back a new empty or cloned PageSize, and name "PageSizes" as the matching table-level class.
''' </summary>
Public Class PageSize
    Inherits BaseRecord

    Private m_gudPageSizeId As Guid
    Private m_intSize As Integer = 0

    Sub New()
        MyBase.New()
        m_strTableName = "tblPageSize"
        m_strPrimaryFieldName = "PageSizeId"
    End Sub

    Public Property PageSizeId() As Guid
        Get
            Return m_gudPageSizeId
        End Get
        Set(ByVal value As Guid)
            m_gudPageSizeId = value
        End Set
    End Property

    Public Property Size() As Integer
        Get
            Return m_intSize
        End Get
        Set(ByVal value As Integer)
            m_intSize = value
        End Set
    End Property

    Public Overrides Sub SetId(PKId As Guid)
        PageSizeId = PKId
    End Sub

    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objNewPageSize As New PageSize
        If bClone Then Clone(objNewPageSize)
        Return objNewPageSize
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "PageSizes"
    End Function

End Class
