''' <summary>
''' Record for one row of tblShowCostCenterInTimesheetBy, with a Guid key, Name and ruName. The
''' constructor sets the inherited table and key names, SetId assigns the key, and Copy returns a
''' new instance that Clone fills only when bClone is true. GetTableLevelClassName points to
''' ShowCostCenterInTimesheetBys, the collection class built on this record.
''' </summary>
Public Class ShowCostCenterInTimesheetBy
    Inherits BaseRecord

    Private m_gudShowCostCenterInTimesheetById As Guid
    Public Property ShowCostCenterInTimesheetById() As Guid
        Get
            Return m_gudShowCostCenterInTimesheetById
        End Get
        Set(ByVal Value As Guid)
            m_gudShowCostCenterInTimesheetById = Value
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
        m_strTableName = "tblShowCostCenterInTimesheetBy"
        ' ShowCostCenterInTimesheetBys deletes by this name and filters by the same literal, so
        ' both must stay equal.
        m_strPrimaryFieldName = "ShowCostCenterInTimesheetById"
    End Sub

    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.ShowCostCenterInTimesheetById = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objShowCostCenterInTimesheetBy As New ShowCostCenterInTimesheetBy

        ' When bClone is false, the copy carries only default field values.
        If bClone Then
            Clone(objShowCostCenterInTimesheetBy)
        End If
        Return objShowCostCenterInTimesheetBy
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "ShowCostCenterInTimesheetBys"
    End Function

End Class
