''' <summary>
''' Summary of tblTimesheetPeriodType. Rows are the period kinds named by Utilities.timesheetperiodtype_*.
''' </summary>
Public Class TimesheetPeriodType
    Inherits BaseRecord

    Private m_gudTimesheetPeriodTypeId As Guid
    Private m_strName As String = ""
    Private m_dtInitialDayPeriod As DateTime = #1/1/1900#
    Private m_dtInitialDayMonth As DateTime = #1/1/1900#
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    Public Sub New()
        m_strTableName = "tblTimesheetPeriodType"
        m_strPrimaryFieldName = "TimesheetPeriodTypeId"
    End Sub

#Region "Properties"
    Public Property TimesheetPeriodTypeId() As Guid
        Get
            Return m_gudTimesheetPeriodTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimesheetPeriodTypeId = Value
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
    Public Property InitialDayPeriod() As DateTime
        Get
            Return m_dtInitialDayPeriod
        End Get
        Set(ByVal Value As DateTime)
            m_dtInitialDayPeriod = Value
        End Set
    End Property
    Public Property InitialDayMonth() As DateTime
        Get
            Return m_dtInitialDayMonth
        End Get
        Set(ByVal Value As DateTime)
            m_dtInitialDayMonth = Value
        End Set
    End Property
    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property
    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtStatusChangeDate = Value
        End Set
    End Property
    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtCreationDate = Value
        End Set
    End Property
    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property
    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtModificationDate = Value
        End Set
    End Property
    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property
#End Region

#Region "Public Methods from BaseRecord"
    Public Overrides Overloads Sub SetId(ByVal PKId As System.Guid)
        TimesheetPeriodTypeId = PKId
    End Sub
    Public Overrides Overloads Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objTimesheetPeriodType As New TimesheetPeriodType
        If bClone Then
            Clone(objTimesheetPeriodType)
        End If
        Return objTimesheetPeriodType
    End Function
    Public Overrides Function GetTableLevelClassName() As String
        Return "TimesheetPeriodTypes"
    End Function
#End Region

End Class
