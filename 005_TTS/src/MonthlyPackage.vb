''' <summary>
''' Holds one monthly package record: its id, Name, ruName and OrderBy, the column MonthlyPackages
''' sorts by. The constructor stores the table name and key field name in inherited fields. SetId
''' writes a new key into MonthlyPackageId.
''' </summary>
Public Class MonthlyPackage
    Inherits BaseRecord


#Region "Variables"
    Private m_gudMonthlyPackageId As Guid
    Private m_strName As String = ""
    Private m_strruName As String = ""
    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0.
    ''' </summary>
    Private m_intOrderBy As Integer = Nothing

#End Region


#Region " Constructors "

    Public Sub New()
        MyBase.New()
        m_strTableName = "tblMonthlyPackage"
        m_strPrimaryFieldName = "MonthlyPackageId"
    End Sub

#End Region

#Region " Properties "

    Public Property MonthlyPackageId() As Guid
        Get
            Return m_gudMonthlyPackageId
        End Get
        Set(ByVal Value As Guid)
            m_gudMonthlyPackageId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property ruName() As String
        Get
            Return m_strruName
        End Get
        Set(ByVal Value As String)
            m_strruName = Value
        End Set
    End Property

    Public Property OrderBy() As Integer
        Get
            Return m_intOrderBy
        End Get
        Set(ByVal Value As Integer)
            m_intOrderBy = Value
        End Set
    End Property

#End Region

#Region " Methods "
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        MonthlyPackageId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new MonthlyPackage. The inherited Clone fills it only when bClone is True;
    ''' otherwise it keeps the default field values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim obj As New MonthlyPackage()
        If bClone = True Then
            Clone(obj)
        End If
        Copy = obj
    End Function

#End Region

    ''' <summary>
    ''' Names the table-level class paired with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "MonthlyPackages"
    End Function
End Class 'MonthlyPackage
