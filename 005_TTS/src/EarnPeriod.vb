Public Class EarnPeriod
    Inherits BaseRecord

    Private m_gudEarnPeriodId As System.Guid
    Private m_strName As String = ""
    Private m_bySortOrder As Byte = 0


#Region " Constructors "
    'This class consists of standard properties and methods for huserporption of objects
    'Also here the data is initialised.
    'Here the object ID is set and when Save gets called Insert occurs
    Sub New()
        MyBase.New()
        MyBase.m_strTableName = "tblEarnPeriod"
        MyBase.m_strPrimaryFieldName = "EarnPeriodId"
    End Sub

#End Region

#Region "Public properties"
    'Public  Properties  all end with 'Public Property' these are the properties of the module 
    'they are used both in the presentation layer and in the database layer
    Public Property EarnPeriodId() As System.Guid
        Get
            Return Me.m_gudEarnPeriodId
        End Get
        Set(ByVal Value As System.Guid)
            Me.m_gudEarnPeriodId = Value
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

    Public Property SortOrder() As Byte
        Get
            Return Me.m_bySortOrder
        End Get
        Set(ByVal Value As Byte)
            Me.m_bySortOrder = Value
        End Set
    End Property
#End Region

#Region "Public functions"
    'Public  Methods that relate to the whole object but not to a specific record
    'like  Copy() which makes a copy of the object 


    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        EarnPeriodId = PKId

    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim NewEarnPeriod As New TTS.EarnPeriod
        If bClone Then
            Me.Clone(NewEarnPeriod)
        End If

        Return NewEarnPeriod

    End Function

#End Region

#Region "Shared functions"
    'Shared  Methods are methods that pertain to the whole class 

    Overrides Function GetTableLevelClassName() As String
        Return "EarnPeriods"

    End Function

#End Region

End Class
