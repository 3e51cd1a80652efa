''' <summary>
''' Holds one row of tblShowAdditionalProjectInformationTypeinTimesheet, keyed by
''' ShowAdditionalProjectInformationTypeinTimesheetId, with Name and ruName text values that default
''' to empty strings. The constructor sets the table and key names, SetId writes a new key into the
''' Id property, and GetTableLevelClassName names the plural collection class.
''' </summary>
Public Class ShowAdditionalProjectInformationTypeinTimesheet
    Inherits BaseRecord

    Private m_gudShowAdditionalProjectInformationTypeinTimesheetId As Guid
    Private m_strName As String = ""
    Private m_strruName As String = ""

    Public Sub New()

        m_strTableName = "tblShowAdditionalProjectInformationTypeinTimesheet"
        m_strPrimaryFieldName = "ShowAdditionalProjectInformationTypeinTimesheetId"
    End Sub

    Public Property ShowAdditionalProjectInformationTypeinTimesheetId As Guid
        Get
            Return m_gudShowAdditionalProjectInformationTypeinTimesheetId
        End Get
        Set(value As Guid)
            m_gudShowAdditionalProjectInformationTypeinTimesheetId = value

        End Set
    End Property

    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(value As String)
            m_strName = value

        End Set
    End Property

    Public Property ruName As String
        Get
            Return m_strruName
        End Get
        Set(value As String)
            m_strruName = value

        End Set
    End Property

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.ShowAdditionalProjectInformationTypeinTimesheetId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

        ' copy is the implicit return variable, so a blank instance is returned unless bClone
        ' first passes it to the inherited Clone.
        copy = New ShowAdditionalProjectInformationTypeinTimesheet()
        If bClone Then
            Me.Clone(copy)
        End If

    End Function


    Public Overrides Function GetTableLevelClassName() As String
        Return "ShowAdditionalProjectInformationTypeinTimesheets"
    End Function

End Class
