''' <summary>
''' Holds one hours-format row: a Guid key plus Name and ruName, both starting empty. The
''' constructor sets the inherited table and key-field names used when SQL is built for this record.
''' The overrides hand BaseRecord the key setter, a copy of the record and the name of its
''' collection class.
''' </summary>
Public Class TimeEntryHoursFormat
    Inherits BaseRecord
#Region " Class Member Declarations "
    Private m_gudTimeEntryHoursFormatId As Guid
    Private m_strName As String = ""
    Private m_strruName As String = ""
#End Region
    Public Sub New()
        MyBase.New()
        Me.m_strTableName = "tblTimeEntryHoursFormat"
        Me.m_strPrimaryFieldName = "TimeEntryHoursFormatId"
    End Sub

    Public Property TimeEntryHoursFormatId() As Guid
        Get
            Return Me.m_gudTimeEntryHoursFormatId
        End Get
        Set(value As Guid)
            Me.m_gudTimeEntryHoursFormatId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.m_strName
        End Get
        Set(value As String)
            Me.m_strName = value
        End Set
    End Property
    Public Property ruName() As String
        Get
            Return Me.m_strruName
        End Get
        Set(value As String)
            Me.m_strruName = value
        End Set
    End Property


    ''' <summary>
    ''' Routes the key through the TimeEntryHoursFormatId property, so getter and setter share one
    ''' field.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.TimeEntryHoursFormatId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new empty instance. Only when bClone is True is it filled by the inherited Clone
    ''' first.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim newTimeEntryHoursFormat As TimeEntryHoursFormat

        newTimeEntryHoursFormat = New TimeEntryHoursFormat

        If bClone Then Me.Clone(newTimeEntryHoursFormat)

        Return newTimeEntryHoursFormat
    End Function

    ''' <summary>
    ''' Returns the collection class name as a fixed string, so renaming that class means updating
    ''' this string.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "TimeEntryHoursFormats"
    End Function

End Class
