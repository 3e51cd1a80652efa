''' <summary>
''' Holds one row of the task team table as Guid keys and dates, and lazily loads the related task,
''' employee, status, account and audit employees on demand. The constructor sets the table name and
''' primary key field name that BaseRecord and the TaskTeams collection read back through
''' GetTableName. Each related-object function looks its object up only on the first call, using the
''' stored Guid converted to a string, and caches the result in a private field. Date fields start
''' at 1/1/1900, the same value TaskTeams treats as "no date filter". Copy, SetId and
''' GetTableLevelClassName are the hooks BaseRecord overrides to create, key and pair this record
''' with its collection class.
''' </summary>
Public Class TaskTeam
    Inherits BaseRecord


    Public Sub New()
        MyBase.New()
        ' These base-class fields tell the shared data code which table and key column this record
        ' maps to, so they must be set before any query or save.
        m_strTableName = "tblTaskTeam"
        m_strPrimaryFieldName = "TaskTeamId"

    End Sub

#Region "TaskTeam Properties"


    Private m_gudTaskTeamId As Guid
    Public Property TaskTeamId() As Guid
        Get
            Return Me.m_gudTaskTeamId
        End Get
        Set(value As Guid)
            m_gudTaskTeamId = value
        End Set
    End Property


    Private m_gudTaskId As Guid
    Public Property TaskId() As Guid
        Get
            Return Me.m_gudTaskId
        End Get
        Set(value As Guid)
            m_gudTaskId = value
        End Set
    End Property


    Private m_gudEmployeeId As Guid
    Public Property EmployeeId() As Guid
        Get
            Return Me.m_gudEmployeeId
        End Get
        Set(value As Guid)
            m_gudEmployeeId = value
        End Set
    End Property


    Private m_gudStatusId As Guid
    Public Property StatusId() As Guid
        Get
            Return Me.m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property


    ''' <summary>
    ''' 1/1/1900 is the "unset" date: TaskTeams skips a date filter whose value equals it.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Public Property StatusChangeDate() As DateTime
        Get
            Return Me.m_dtStatusChangeDate
        End Get
        Set(value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property


    Private m_dtCreationDate As DateTime = #1/1/1900#
    Public Property CreationDate() As DateTime
        Get
            Return Me.m_dtCreationDate
        End Get
        Set(value As DateTime)
            m_dtCreationDate = value
        End Set
    End Property


    Private m_gudCreatedById As Guid
    Public Property CreatedById() As Guid
        Get
            Return Me.m_gudCreatedById
        End Get
        Set(value As Guid)
            m_gudCreatedById = value
        End Set
    End Property


    Private m_dtModificationDate As DateTime = #1/1/1900#
    Public Property ModificationDate() As DateTime
        Get
            Return Me.m_dtModificationDate
        End Get
        Set(value As DateTime)
            m_dtModificationDate = value
        End Set
    End Property


    Private m_gudModifyById As Guid
    Public Property ModifyById() As Guid
        Get
            Return Me.m_gudModifyById
        End Get
        Set(value As Guid)
            m_gudModifyById = value
        End Set
    End Property


    Private m_gudAccountId As Guid
    Public Property AccountId() As Guid
        Get
            Return Me.m_gudAccountId
        End Get
        Set(value As Guid)
            m_gudAccountId = value
        End Set
    End Property

#End Region

#Region "Utility Foreign Key Functions"
    ''' <summary>
    ''' Cache for Task(). It is filled on the first call and is not cleared when TaskId changes, so
    ''' a later TaskId change still returns the first task loaded.
    ''' </summary>
    Private m_objTask As Task
    ''' <summary>
    ''' Looks the task up through a new Tasks collection by the string form of TaskId, then returns
    ''' the cached object on later calls.
    ''' </summary>
    Public Function Task() As Task
        If m_objTask Is Nothing Then
            Dim objTasks As Tasks = New Tasks
            m_objTask = objTasks.GetById(m_gudTaskId.ToString)
        End If
        Return m_objTask
    End Function
    Private m_objEmployee As Employee
    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim objEmployees As Employees = New Employees
            m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString)
        End If
        Return m_objEmployee
    End Function
    Private m_objStatus As Status
    ''' <summary>
    ''' Uses Utilities.GetStatus with the string form of StatusId and keeps only the first item of
    ''' the list it returns.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim alStatus As ArrayList = New ArrayList
            alStatus = TTS.Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            ' If no status comes back, m_objStatus stays Nothing, so the next call queries again
            ' instead of caching an empty result.
            If alStatus.Count > 0 Then
                m_objStatus = CType(alStatus.Item(0), TTS.Status)
            End If
        End If
        Return m_objStatus
    End Function
    Private m_objCreatedBy As Employee
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function
    Private m_objModifyBy As Employee
    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As Employees = New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function
    Private m_objAccount As Account
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As Accounts = New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function
#End Region

    ''' <summary>
    ''' Called through BaseRecord to assign a new primary key; it writes the key straight into
    ''' TaskTeamId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        Me.TaskTeamId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new TaskTeam. Only when bClone is True does it pass the new object to Clone
    ''' to take this record's data; otherwise the caller gets a fresh record with default values.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim newTaskTeam As TaskTeam = New TaskTeam
        If (bClone) Then
            Me.Clone(newTaskTeam)
        End If
        Return newTaskTeam
    End Function

    ''' <summary>
    ''' Names the collection class paired with this record, which is TaskTeams below.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "TaskTeams"

    End Function
End Class
