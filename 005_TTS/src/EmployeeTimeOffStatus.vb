''' <summary>
''' Holds one row of tblEmployeeTimeOffStatus: an employee's earned, consumed, carry-forward and
''' available amounts for one time-off type, with status, audit and earn/reset dates. Related rows
''' are kept as Guid keys, and each navigation function turns its key into an object on first call
''' and caches it in a matching m_obj field for the life of the instance. The constructor fills the
''' table and primary-key names on inherited fields, while SetId and Copy override base hooks that
''' set the key and create a new instance.
''' </summary>
Public Class EmployeeTimeOffStatus
    Inherits BaseRecord
    ''' <summary>
    ''' Primary key value; SetId writes it through the EmployeeTimeOffStatusId property.
    ''' </summary>
    Private m_gudEmployeeTimeOffStatusId As Guid
    Private m_gudEmployeeId As Guid
    Private m_gudTimeOffTypeId As Guid
    ''' <summary>
    ''' The counts start at zero, so a new record reports nothing earned, consumed or available
    ''' until they are set.
    ''' </summary>
    Private m_intEarned As Integer = 0
    Private m_intConsumed As Integer = 0
    Private m_intAvailable As Integer = 0
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Each date field starts at 31 Dec 1899 rather than Date.MinValue, so a field that was never
    ''' assigned keeps that value.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = New Date(1899, 12, 31, 0, 0, 0)
    Private m_dtCreationDate As Date = New Date(1899, 12, 31, 0, 0, 0)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = New Date(1899, 12, 31, 0, 0, 0)
    Private m_dtLastEarnedDate As Date = New Date(1899, 12, 31, 0, 0, 0)
    Private m_dtLastResetDate As Date = New Date(1899, 12, 31, 0, 0, 0)
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    Private m_gudTimeOffPolicyDetialId As Guid
    Private m_intCarryForward As Integer = 0

    ''' <summary>
    ''' Caches for the navigation functions below; each stays Nothing until its function first loads
    ''' it.
    ''' </summary>
    Private m_objEmployee As Employee
    Private m_objTimeOffType As TimeOffType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    Private m_objTimeOffPolicyDetial As TimeOffPolicyDetial
    ''' <summary>
    ''' Only the table and primary-key names are set here; every Guid field keeps its default value
    ''' until assigned.
    ''' </summary>
    Public Sub New()
        Me.m_strTableName = "tblEmployeeTimeOffStatus"
        Me.m_strPrimaryFieldName = "EmployeeTimeOffStatusId"
    End Sub
    Public Property [EmployeeTimeOffStatusId] As Guid
        Get
            Return Me.m_gudEmployeeTimeOffStatusId
        End Get
        Set(value As Guid)
            m_gudEmployeeTimeOffStatusId = value
        End Set
    End Property
    Public Property [TimeOffPolicyDetialId] As Guid
        Get
            Return Me.m_gudTimeOffPolicyDetialId
        End Get
        Set(value As Guid)
            m_gudTimeOffPolicyDetialId = value
        End Set
    End Property
    Public Property [EmployeeId] As Guid
        Get
            Return Me.m_gudEmployeeId
        End Get
        Set(value As Guid)
            m_gudEmployeeId = value
        End Set
    End Property
    Public Property [TimeOffTypeId] As Guid
        Get
            Return Me.m_gudTimeOffTypeId
        End Get
        Set(value As Guid)
            m_gudTimeOffTypeId = value
        End Set
    End Property
    Public Property [Earned] As Integer
        Get
            Return Me.m_intEarned
        End Get
        Set(value As Integer)
            m_intEarned = value
        End Set
    End Property
    Public Property [Consumed] As Integer
        Get
            Return Me.m_intConsumed
        End Get
        Set(value As Integer)
            m_intConsumed = value
        End Set
    End Property
    Public Property [CarryForward] As Integer
        Get
            Return Me.m_intCarryForward
        End Get
        Set(value As Integer)
            m_intCarryForward = value
        End Set
    End Property
    ''' <summary>
    ''' Available is stored on its own: no setter here derives it from Earned, Consumed or
    ''' CarryForward, so callers must keep the three in step.
    ''' </summary>
    Public Property [Available] As Integer
        Get
            Return Me.m_intAvailable
        End Get
        Set(value As Integer)
            m_intAvailable = value
        End Set
    End Property
    Public Property [StatusId] As Guid
        Get
            Return Me.m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property
    Public Property [StatusChangeDate] As Date
        Get
            Return Me.m_dtStatusChangeDate
        End Get
        Set(value As Date)
            m_dtStatusChangeDate = value
        End Set
    End Property
    Public Property [LastEarnedDate] As Date
        Get
            Return Me.m_dtLastEarnedDate
        End Get
        Set(value As Date)
            m_dtLastEarnedDate = value
        End Set
    End Property
    Public Property [LastResetDate] As Date
        Get
            Return Me.m_dtLastResetDate
        End Get
        Set(value As Date)
            m_dtLastResetDate = value
        End Set
    End Property
    Public Property [CreationDate] As Date
        Get
            Return Me.m_dtCreationDate
        End Get
        Set(value As Date)
            m_dtCreationDate = value
        End Set
    End Property
    Public Property [CreatedById] As Guid
        Get
            Return Me.m_gudCreatedById
        End Get
        Set(value As Guid)
            m_gudCreatedById = value
        End Set
    End Property
    Public Property [ModificationDate] As Date
        Get
            Return Me.m_dtModificationDate
        End Get
        Set(value As Date)
            m_dtModificationDate = value
        End Set
    End Property
    Public Property [ModifyById] As Guid
        Get
            Return Me.m_gudModifyById
        End Get
        Set(value As Guid)
            m_gudModifyById = value
        End Set
    End Property
    Public Property [AccountId] As Guid
        Get
            Return Me.m_gudAccountId
        End Get
        Set(value As Guid)
            m_gudAccountId = value
        End Set
    End Property
    ''' <summary>
    ''' Lazy load: the first call passes the key as a string to TimeOffPolicyDetials.GetById and
    ''' caches the result. Later calls return the cached object even if TimeOffPolicyDetialId has
    ''' changed since then. If the lookup gives Nothing, the cache stays empty and the next call
    ''' looks it up again.
    ''' </summary>
    Public Function TimeOffPolicyDetial() As TimeOffPolicyDetial
        If m_objTimeOffPolicyDetial Is Nothing Then
            Dim objTimeOffPolicyDetials As New TimeOffPolicyDetials
            Me.m_objTimeOffPolicyDetial = objTimeOffPolicyDetials.GetById(Me.m_gudTimeOffPolicyDetialId.ToString)
        End If

        Return Me.m_objTimeOffPolicyDetial
    End Function
    ''' <summary>
    ''' The same lazy pattern, keyed on EmployeeId. Setting EmployeeId after this has run does not
    ''' refresh the Employee it returns.
    ''' </summary>
    Public Function Employee() As Employee

        If m_objEmployee Is Nothing Then
            Dim objEmployees As New Employees
            Me.m_objEmployee = objEmployees.GetById(Me.m_gudEmployeeId.ToString)
        End If

        Return Me.m_objEmployee
    End Function

    Public Function TimeOffType() As TimeOffType

        If m_objTimeOffType Is Nothing Then
            Dim objTimeOffTypes As New TimeOffTypes
            Me.m_objTimeOffType = objTimeOffTypes.GetById(Me.m_gudTimeOffTypeId.ToString)
        End If

        Return Me.m_objTimeOffType
    End Function
    ''' <summary>
    ''' The status is read through Utilities.GetStatus, which returns an ArrayList, and only the
    ''' first element is kept. An empty list leaves m_objStatus as Nothing, so the call returns
    ''' Nothing and queries again next time.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            ' The new ArrayList is replaced at once by the result of GetStatus on the next line.
            Dim objStatus As New ArrayList
            objStatus = Utilities.GetStatus(Me.m_gudStatusId.ToString, True, False, "")
            If objStatus.Count > 0 Then
                m_objStatus = objStatus(0)
            End If
        End If
        Return Me.m_objStatus
    End Function
    ''' <summary>
    ''' CreatedBy and ModifyBy both use Employees.GetById but cache into separate fields, so the two
    ''' can point to different employees.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            Me.m_objCreatedBy = objEmployees.GetById(Me.m_gudCreatedById.ToString)
        End If
        Return Me.m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            Me.m_objModifyBy = objEmployees.GetById(Me.m_gudModifyById.ToString)
        End If
        Return Me.m_objModifyBy
    End Function
    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            Me.m_objAccount = objAccounts.GetById(Me.m_gudAccountId.ToString)
        End If
        Return Me.m_objAccount
    End Function


    ''' <summary>
    ''' Base-class hook for assigning the primary key; it goes through the property, so any later
    ''' logic added to that setter also runs here.
    ''' </summary>
    Public Overrides Sub SetId(PKId As Guid)
        Me.EmployeeTimeOffStatusId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False the caller gets a blank record with only the constructor defaults. With
    ''' True the inherited Clone is called on that new instance before it is returned.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objCloneRecord As New EmployeeTimeOffStatus
        If (bClone) Then
            Clone(objCloneRecord)
        End If
        Return objCloneRecord
    End Function
    ''' <summary>
    ''' Returns this fixed string, spelling as it stands, for the base class to use as the
    ''' collection-level class name.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmployeeTimeOffStatuss"
    End Function
End Class
