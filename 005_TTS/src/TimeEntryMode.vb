' Defines the record for one time-entry mode, with a Guid id, a Name and a ruName. The constructor
' sets the table name tblTimeEntryMode and the key column TimeEntryModeId. TimeEntryModes passes a
' new instance of this class to its base and builds its SQL from the names this object reports.
Imports TTS
Imports TTSL.BaseTypes.DB.QueryManager
Imports CALLANIX.DB.QueryManager
Namespace Global.TTS

    Public Class TimeEntryMode
        Inherits BaseRecord
#Region " Private and Public Members"
        Private m_gudTimeEntryModeId As Guid
        Private m_strName As String = ""
        Private m_strruName As String = ""

        Public Property TimeEntryModeId() As Guid
            Get
                Return m_gudTimeEntryModeId
            End Get
            Set(value As Guid)
                m_gudTimeEntryModeId = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_strName
            End Get
            Set(value As String)
                m_strName = value
            End Set
        End Property

        Public Property ruName() As String
            Get
                Return m_strruName
            End Get
            Set(value As String)
                m_strruName = value
            End Set
        End Property

        ''' <summary>
        ''' Puts the generic primary-key value passed in into TimeEntryModeId, the column named as
        ''' the key in the constructor.
        ''' </summary>
        Public Overrides Sub SetId(PKId As Guid)
            TimeEntryModeId = PKId
        End Sub
#End Region


#Region " Methods "

        Public Sub New()

            m_strTableName = "tblTimeEntryMode"  'SET the table name
            m_strPrimaryFieldName = "TimeEntryModeId"
        End Sub

        ''' <summary>
        ''' Always returns a new TimeEntryMode. Clone is given that instance only when bClone is
        ''' True; otherwise the caller gets a blank record with only the constructor's table and key
        ''' names set.
        ''' </summary>
        Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
            Dim cp As New TimeEntryMode
            If (bClone) Then
                Clone(cp)
            End If
            Return cp
        End Function

        ''' <summary>
        ''' Names the collection class, TimeEntryModes, that works with this record.
        ''' </summary>
        Public Overrides Function GetTableLevelClassName() As String
            Return "TimeEntryModes"
        End Function

#End Region

    End Class

End Namespace
