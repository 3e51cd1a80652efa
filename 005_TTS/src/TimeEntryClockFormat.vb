''' <summary>
''' Holds one clock-format row: its Guid key, a Name and a ruName, each empty until set. The
''' constructor fills in the inherited table and key-field names that the collection class
''' TimeEntryClockFormats uses in its SQL. SetId, Copy and GetTableLevelClassName override
''' BaseRecord hooks to supply this key, a new instance and the collection class name.
''' </summary>
Public Class TimeEntryClockFormat
    Inherits BaseRecord
#Region " Class Member Declarations "
    Private m_gudTimeEntryClockFormatId As Guid
    Private m_strName As String = ""
    Private m_strruName As String = ""
#End Region
    Public Sub New()
        MyBase.New()
        Me.m_strTableName = "tblTimeEntryClockFormat"
        Me.m_strPrimaryFieldName = "TimeEntryClockFormatId"
    End Sub

    Public Property TimeEntryClockFormatId() As Guid
        Get
            Return Me.m_gudTimeEntryClockFormatId
        End Get
        Set(value As Guid)
            Me.m_gudTimeEntryClockFormatId = value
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
    ''' Sets the key through the property, so the value lands in the same field the getter returns.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.TimeEntryClockFormatId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False the result is a fresh instance with empty names. With True the new
    ''' instance is passed to the inherited Clone before it is returned.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim newTimeEntryClockFormat As TimeEntryClockFormat

        newTimeEntryClockFormat = New TimeEntryClockFormat

        If bClone Then Me.Clone(newTimeEntryClockFormat)

        Return newTimeEntryClockFormat
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "TimeEntryClockFormats"
    End Function

End Class
