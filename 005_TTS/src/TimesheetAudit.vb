''' <summary>
''' Holds one audit entry for a timesheet: which field changed, its old and new values as text, when
''' it changed, who changed it and the account. Timesheet, UpdateBy and Account look up the related
''' records from their ids on first call and cache them. The overrides and constructor supply this
''' type's table, key field, id setter and copy behaviour.
''' </summary>
Public Class TimesheetAudit
    Inherits BaseRecord

    'local copy of member variables
    Private m_gudTimesheetAuditId As Guid
    ''' <summary>
    ''' TimesheetId links the entry to the timesheet it describes; the Timesheet function resolves
    ''' it.
    ''' </summary>
    Private m_gudTimesheetId As Guid
    Private m_dtUpdateDate As Date = #1/1/1900#
    ''' <summary>
    ''' The field name and both values are stored as strings whatever the type of the audited field,
    ''' and they default to empty.
    ''' </summary>
    Private m_strFieldName As String = ""
    Private m_strOldValue As String = ""
    Private m_strNewValue As String = ""
    Private m_gudUpdateById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' These are caches for the loader functions below. They are not refreshed if the id properties
    ''' change after a load.
    ''' </summary>
    Private m_objTimesheet As Timesheet
    Private m_objUpdateBy As Employee
    Private m_objAccount As Account

    'class properties
    Public Property TimesheetAuditId() As Guid
        Get
            Return m_gudTimesheetAuditId
        End Get
        Set(value As Guid)
            m_gudTimesheetAuditId = value
        End Set
    End Property
    Public Property TimesheetId() As Guid
        Get
            Return m_gudTimesheetId
        End Get
        Set(value As Guid)
            m_gudTimesheetId = value
        End Set
    End Property
    Public Property UpdateDate() As Date
        Get
            Return m_dtUpdateDate
        End Get
        Set(value As Date)
            m_dtUpdateDate = value
        End Set
    End Property
    Public Property FieldName() As String
        Get
            Return m_strFieldName
        End Get
        Set(value As String)
            m_strFieldName = value
        End Set
    End Property
    Public Property OldValue() As String
        Get
            Return m_strOldValue
        End Get
        Set(value As String)
            m_strOldValue = value
        End Set
    End Property
    Public Property NewValue() As String
        Get
            Return m_strNewValue
        End Get
        Set(value As String)
            m_strNewValue = value
        End Set
    End Property
    Public Property UpdateById() As Guid
        Get
            Return m_gudUpdateById
        End Get
        Set(value As Guid)
            m_gudUpdateById = value
        End Set
    End Property
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(value As Guid)
            m_gudAccountId = value
        End Set
    End Property


    ''' <summary>
    ''' Looks the timesheet up by TimesheetId through a Timesheets collection and caches it. A
    ''' Nothing result is not cached, so the lookup repeats on the next call.
    ''' </summary>
    Public Function Timesheet() As Timesheet
        If (m_objTimesheet Is Nothing) Then
            Dim objTimesheets As New Timesheets
            m_objTimesheet = objTimesheets.GetById(m_gudTimesheetId.ToString())
        End If
        Timesheet = m_objTimesheet
    End Function
    ''' <summary>
    ''' The updater is loaded by UpdateById through an Employees collection and cached the same way.
    ''' </summary>
    Public Function UpdateBy() As Employee
        If (m_objUpdateBy Is Nothing) Then
            Dim objEmployees As New Employees
            m_objUpdateBy = objEmployees.GetById(m_gudUpdateById.ToString())
        End If
        UpdateBy = m_objUpdateBy
    End Function
    ''' <summary>
    ''' The account is loaded by AccountId and cached separately from any account held by the
    ''' related Timesheet.
    ''' </summary>
    Public Function Account() As Account
        If (m_objAccount Is Nothing) Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        Account = m_objAccount
    End Function

    'overridden methods
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ' Routes a key supplied through the base type's SetId into TimesheetAuditId.
        TimesheetAuditId = PKId
    End Sub

    ''' <summary>
    ''' Returns a new TimesheetAudit, which Clone fills only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCopy As New TimesheetAudit
        If bClone Then
            Me.Clone(objCopy)
        End If
        Return objCopy
    End Function

    'public methods
    Public Overrides Function GetTableLevelClassName() As String
        ' This is the plural class name for this record type.
        Return "TimesheetAudits"
    End Function

    'constructors

    Public Sub New()
        ' Stores the table name and primary-key field name in inherited fields for this record
        ' type.
        m_strTableName = "tblTimesheetAudit"
        m_strPrimaryFieldName = "TimesheetAuditId"
    End Sub
End Class
