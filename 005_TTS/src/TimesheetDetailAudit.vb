  

''' <summary>
''' Represents one logged change to a timesheet detail line, holding the field that changed, its old
''' and new text, the time total, and the ids of the detail, project, task, account and employee
''' that made the change. Each id is kept as a plain Guid, and the matching object is loaded on
''' first request and then cached. The constructor gives the base record its table and key names,
''' SetId lets the base class assign the key, and GetTableLevelClassName names the collection class
''' that runs queries. The defaults of 1/1/1900, zero and empty strings are the same values that the
''' collection's search methods treat as "no filter".
''' </summary>
Public Class TimesheetDetailAudit
  Inherits BaseRecord
  Private m_gudTimesheetDetailAuditId As Guid
  Private m_gudTimesheetDetailId As Guid
  ''' <summary>
  ''' 1/1/1900 is the "not set" date; the search methods skip the UpdateDate filter when they are
  ''' given this value.
  ''' </summary>
  Private m_dtUpdateDate As DateTime = New DateTime(1900, 1, 1)
  Private m_gudProjectId As Guid
  Private m_gudTaskId As Guid
  ''' <summary>
  ''' A zero total is never used as a search filter, because the collection only filters on
  ''' TotalTime when it is greater than zero.
  ''' </summary>
  Private m_dcTotalTime As Decimal = 0
  Private m_strFieldName As String = ""
  Private m_strOldValue As String = ""
  Private m_strNewValue As String = ""
  Private m_gudUpdateById As Guid
  Private m_gudAccountId As Guid
  ''' <summary>
  ''' Stored only as an id; unlike the other ids there is no cached object or loader for the
  ''' timesheet.
  ''' </summary>
  Private m_gudTimesheetId As Guid
  ''' <summary>
  ''' Caches for the lazy loaders below; each stays Nothing until its loader first runs.
  ''' </summary>
  Private m_objTimesheetDetail As TimesheetDetail
  Private m_objProject As Project
  Private m_objTask As Task
  Private m_objUpdateBy As Employee
  Private m_objAccount As Account

  ''' <summary>
  ''' The table and key names set here are what the collection later uses through
  ''' objBaseRecordObject to build SELECT and DELETE statements.
  ''' </summary>
  Public Sub New()
    m_strTableName = "tblTimesheetDetailAudit"
    m_strPrimaryFieldName = "TimesheetDetailAuditId"
  End Sub

  Public Property TimesheetDetailAuditId() As Guid
    Get
      TimesheetDetailAuditId = m_gudTimesheetDetailAuditId
    End Get
    Set(gudNewId As Guid)
      m_gudTimesheetDetailAuditId = gudNewId
    End Set
  End Property

  Public Property TimesheetDetailId() As Guid
    Get
      TimesheetDetailId = m_gudTimesheetDetailId
    End Get
    Set(gudNewId As Guid)
      m_gudTimesheetDetailId = gudNewId
    End Set
  End Property


  Public Property TimesheetId() As Guid
    Get
      TimesheetId = m_gudTimesheetId
    End Get
    Set(gudNewId As Guid)
      m_gudTimesheetId = gudNewId
    End Set
  End Property

  Public Property UpdateDate() As DateTime
    Get
      UpdateDate = m_dtUpdateDate
    End Get
    Set(dtNewValue As DateTime)
      m_dtUpdateDate = dtNewValue
    End Set
  End Property

  Public Property ProjectId() As Guid
    Get
      ProjectId = m_gudProjectId
    End Get
    Set(gudNewId As Guid)
      m_gudProjectId = gudNewId
    End Set
  End Property

  Public Property TaskId() As Guid
    Get
      TaskId = m_gudTaskId
    End Get
    Set(gudNewId As Guid)
      m_gudTaskId = gudNewId
    End Set
  End Property

  Public Property TotalTime() As Decimal
    Get
      TotalTime = m_dcTotalTime
    End Get
    Set(dcNewValue As Decimal)
      m_dcTotalTime = dcNewValue
    End Set
  End Property

  Public Property FieldName() As String
    Get
      FieldName = m_strFieldName
    End Get
    Set(strNewValue As String)
      m_strFieldName = strNewValue
    End Set
  End Property

  Public Property OldValue() As String
    Get
      OldValue = m_strOldValue
    End Get
    Set(strNewValue As String)
      m_strOldValue = strNewValue
    End Set
  End Property


  Public Property NewValue() As String
    Get
      NewValue = m_strNewValue
    End Get
    Set(strNewValue As String)
      m_strNewValue = strNewValue
    End Set
  End Property

  Public Property UpdateById() As Guid
    Get
      UpdateById = m_gudUpdateById
    End Get
    Set(gudNewId As Guid)
      m_gudUpdateById = gudNewId
    End Set
  End Property

  Public Property AccountId() As Guid
    Get
      AccountId = m_gudAccountId
    End Get
    Set(gudNewId As Guid)
      m_gudAccountId = gudNewId
    End Set
  End Property

  ''' <summary>
  ''' Looks up the detail row by the id's string form on the first call and keeps it. Setting
  ''' TimesheetDetailId afterwards does not clear the cache, so later calls still return the first
  ''' object.
  ''' </summary>
  Public Function TimesheetDetail() As TimesheetDetail

    Dim objTimesheetDetails As TimesheetDetails

    ' If the lookup returned Nothing, the cache stays empty and the next call queries again.
    If m_objTimesheetDetail Is Nothing Then
      objTimesheetDetails = New TimesheetDetails
      m_objTimesheetDetail = objTimesheetDetails.GetById(m_gudTimesheetDetailId.ToString)
    End If

    Return m_objTimesheetDetail

  End Function

  ''' <summary>
  ''' Same lazy pattern as TimesheetDetail, keyed by ProjectId.
  ''' </summary>
  Public Function Project() As Project
    Dim objProjects As Projects

    If m_objProject Is Nothing Then
      objProjects = New Projects
      m_objProject = objProjects.GetById(m_gudProjectId.ToString)
    End If

    Return m_objProject

  End Function

  Public Function Task() As Task
    Dim objTasks As Tasks

    If m_objTask Is Nothing Then
      objTasks = New Tasks
      m_objTask = objTasks.GetById(m_gudTaskId.ToString)
    End If

    Return m_objTask

  End Function

  ''' <summary>
  ''' Loads the employee named by UpdateById, the person who made the change, and caches it.
  ''' </summary>
  Public Function UpdateBy() As Employee
    Dim objEmployees As Employees

    If m_objUpdateBy Is Nothing Then
      objEmployees = New Employees
      m_objUpdateBy = objEmployees.GetById(m_gudUpdateById.ToString)
    End If

    Return m_objUpdateBy

  End Function

  Public Function Account() As Account
    Dim objAccounts As Accounts

    If m_objAccount Is Nothing Then
      objAccounts = New Accounts
      m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
    End If

    Return m_objAccount

  End Function

  ''' <summary>
  ''' Called by the base class to store a primary key, for example one generated when the row is
  ''' inserted.
  ''' </summary>
  Public Overrides Sub SetId(ByVal PKId As Guid)
    TimesheetDetailAuditId = PKId
  End Sub


  ''' <summary>
  ''' Without bClone the result is a new, empty audit with only the constructor defaults; with
  ''' bClone the new instance is passed to Clone before it is returned.
  ''' </summary>
  Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object

    Dim objNew As New TimesheetDetailAudit()

    If bClone = True Then
      Clone(objNew)
    End If

    Copy = objNew

  End Function

  ''' <summary>
  ''' Must match the name of the collection class below.
  ''' </summary>
  Public Overrides Function GetTableLevelClassName() As String
    Return "TimesheetDetailAudits"
  End Function

End Class
