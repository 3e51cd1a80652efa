''' <summary>
''' Record for one row of tblShowAdditionalTaskInformationTypeinTimesheet, holding a Guid key, Name
''' and ruName. The constructor stores the table and key column names in inherited fields, SetId
''' writes the key, and Copy makes a fresh instance that is filled through Clone only when asked.
''' GetTableLevelClassName names the collection class,
''' ShowAdditionalTaskInformationTypeinTimesheets, which builds its queries from this record.
''' </summary>
Public Class ShowAdditionalTaskInformationTypeinTimesheet
    Inherits BaseRecord

    Private m_gudShowAdditionalTaskInformationTypeinTimesheetId As Guid
    Public Property ShowAdditionalTaskInformationTypeinTimesheetId() As Guid
        Get
            Return m_gudShowAdditionalTaskInformationTypeinTimesheetId
        End Get
        Set(ByVal Value As Guid)
            m_gudShowAdditionalTaskInformationTypeinTimesheetId = Value
        End Set
    End Property

    Private m_strName As String = ""
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property
	
	Private m_strruName As String = ""
    Public Property ruName() As String
        Get
            Return m_strruName
        End Get
        Set(ByVal Value As String)
            m_strruName = Value
        End Set
    End Property

    Public Sub New()
        ' The key column name must stay equal to the literal
        ' ShowAdditionalTaskInformationTypeinTimesheetId that the collection class uses in its
        ' filters.
        m_strTableName = "tblShowAdditionalTaskInformationTypeinTimesheet"
        m_strPrimaryFieldName = "ShowAdditionalTaskInformationTypeinTimesheetId"
    End Sub

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.ShowAdditionalTaskInformationTypeinTimesheetId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objShowAdditionalTaskInformationTypeinTimesheet As New ShowAdditionalTaskInformationTypeinTimesheet

        ' Without bClone, the returned instance keeps default values: an empty Guid and empty
        ' strings.
        If bClone Then
            Clone(objShowAdditionalTaskInformationTypeinTimesheet)
        End If
        Return objShowAdditionalTaskInformationTypeinTimesheet
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "ShowAdditionalTaskInformationTypeinTimesheets"
    End Function

End Class
