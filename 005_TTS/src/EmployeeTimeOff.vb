' Holds one row of tblEmployeeTimeOff in memory as a BaseRecord. Plain properties carry the column
' values, and parameterless functions turn the stored Guid foreign keys into related objects on
' first call, caching them in private fields. The constructor tells the base class which table and
' key column to use. SetId, Copy and GetTableLevelClassName are the overrides through which the
' inherited code assigns the key, makes new instances and finds the matching collection class. No
' query is written here: every lookup goes through a collection class's GetById or through
' Utilities.GetStatus.
Imports System.Data.SqlClient
Imports TTSLEncryption.Encryption


Public Class EmployeeTimeOff
    Inherits BaseRecord

    ''' <summary>
    ''' Primary key of the row, written either through the property or through SetId.
    ''' </summary>
    Private m_gudEmployeeTimeOffId As Guid
    Private m_gudTimeOffTypeId As Guid
    ''' <summary>
    ''' Date fields start at 1 January 1900 rather than Date.MinValue, so a date that was never
    ''' assigned reads as that day; Guid fields that are never assigned hold Guid.Empty.
    ''' </summary>
    Private m_dtStartDate As Date = #1/1/1900#
    Private m_dtEndDate As Date = #1/1/1900#
    Private m_intDayOff As Integer = 0
    Private m_dcHoursOff As Decimal = 0.0
    Private m_strDescription As String = ""
    Private m_gudEmployeeId As Guid
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    Private m_dtSubmittedDate As Date = #1/1/1900#
    Private m_gudTimeOffPolicyId As Guid
    Private m_gudProjectId As Guid
    Private m_bIsTimesheet As Boolean = False

    ''' <summary>
    ''' Caches for the lookup functions below. Each stays Nothing until its function first gets an
    ''' object back, and no Id setter clears it, so changing TimeOffTypeId after TimeOffType() has
    ''' run still returns the earlier type.
    ''' </summary>
    Private m_objTimeOffType As TimeOffType
    Private m_objEmployee As Employee
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    Private m_objTimeOffPolicy As TimeOffPolicy
    Private m_objProject As Project

    Public Sub New()
        MyBase.New()
        'set the table name
        m_strTableName = "tblEmployeeTimeOff"
        m_strPrimaryFieldName = "EmployeeTimeOffId"
    End Sub

    Public Property EmployeeTimeOffId() As Guid
        Get
            EmployeeTimeOffId = m_gudEmployeeTimeOffId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeTimeOffId = Value
        End Set
    End Property

    Public Property TimeOffTypeId() As Guid
        Get
            TimeOffTypeId = m_gudTimeOffTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimeOffTypeId = Value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            StartDate = m_dtStartDate
        End Get
        Set(ByVal Value As Date)
            m_dtStartDate = Value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            EndDate = m_dtEndDate
        End Get
        Set(ByVal Value As Date)
            m_dtEndDate = Value
        End Set
    End Property

    Public Property DayOff() As Integer
        Get
            DayOff = m_intDayOff
        End Get
        Set(ByVal Value As Integer)
            m_intDayOff = Value
        End Set
    End Property

    Public Property HoursOff() As Decimal
        Get
            HoursOff = m_dcHoursOff
        End Get
        Set(ByVal Value As Decimal)
            m_dcHoursOff = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property IsTimesheet() As Boolean
        Get
            IsTimesheet = m_bIsTimesheet
        End Get
        Set(ByVal Value As Boolean)
            m_bIsTimesheet = Value
        End Set
    End Property

    Public Property EmployeeId() As Guid
        Get
            EmployeeId = m_gudEmployeeId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeId = Value
        End Set
    End Property

    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As Date
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
            m_dtCreationDate = Value
        End Set
    End Property

    Public Property CreatedById() As Guid
        Get
            CreatedById = m_gudCreatedById
        End Get
        Set(ByVal Value As Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    Public Property ModificationDate() As Date
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
            m_dtModificationDate = Value
        End Set
    End Property

    Public Property ModifyById() As Guid
        Get
            ModifyById = m_gudModifyById
        End Get
        Set(ByVal Value As Guid)
            m_gudModifyById = Value
        End Set
    End Property

    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    Public Property SubmittedDate() As Date
        Get
            SubmittedDate = m_dtSubmittedDate
        End Get
        Set(ByVal Value As Date)
            m_dtSubmittedDate = Value
        End Set
    End Property

    Public Property TimeOffPolicyId() As Guid
        Get
            TimeOffPolicyId = m_gudTimeOffPolicyId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimeOffPolicyId = Value
        End Set
    End Property

    Public Property ProjectId() As Guid
        Get
            ProjectId = m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property

    Public Function TimeOffType() As TimeOffType
        ' The Guid is passed to GetById in string form. If GetById returns Nothing the cache stays
        ' empty, and the next call queries again instead of remembering the miss.
        If m_objTimeOffType Is Nothing Then
            Dim objTimeOff As New TimeOffTypes
            m_objTimeOffType = objTimeOff.GetById(m_gudTimeOffTypeId.ToString)
        End If

        TimeOffType = m_objTimeOffType
    End Function

    Public Function Employee() As Employee
        If m_objEmployee Is Nothing Then
            Dim objEmployee As New Employees
            m_objEmployee = objEmployee.GetById(m_gudEmployeeId.ToString)
        End If

        Employee = m_objEmployee
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            ' GetStatus returns a list and only its first entry is kept. An empty list leaves
            ' Status() returning Nothing, and it retries on the next call.
            Dim arrRet As New ArrayList
            arrRet = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arrRet.Count > 0 Then
                m_objStatus = arrRet(0)
            End If
        End If

        Status = m_objStatus
    End Function

    ''' <summary>
    ''' CreatedBy and ModifyBy keep separate caches, so when both Ids name the same employee that
    ''' employee is loaded twice, as two distinct objects.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim obj As New Employees
            m_objCreatedBy = obj.GetById(m_gudCreatedById.ToString)
        End If

        CreatedBy = m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim obj As New Employees
            m_objModifyBy = obj.GetById(m_gudModifyById.ToString)
        End If

        ModifyBy = m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccount As New Accounts
            m_objAccount = objAccount.GetById(m_gudAccountId.ToString)
        End If

        Account = m_objAccount
    End Function

    Public Function TimeOffPolicy() As TimeOffPolicy
        If m_objTimeOffPolicy Is Nothing Then
            Dim objParent As New TimeOffPolicys
            m_objTimeOffPolicy = objParent.GetById(m_gudTimeOffPolicyId.ToString)
        End If

        TimeOffPolicy = m_objTimeOffPolicy
    End Function

    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim objParent As New Projects
            m_objProject = objParent.GetById(m_gudProjectId.ToString)
        End If

        Project = m_objProject
    End Function

    ''' <summary>
    ''' Writes the given key into EmployeeTimeOffId and leaves every other field and cache as it
    ''' was.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        EmployeeTimeOffId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False the caller gets a new default instance with empty Guids, zero day and hour
    ''' counts and 1900 dates. With True that instance is first passed to the inherited Clone.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim obj As New EmployeeTimeOff

        If bClone Then
            Clone(obj)
        End If

        Copy = obj
    End Function

    ''' <summary>
    ''' Names the collection class EmployeeTimeOffs, the same type EmployeeTimeOffAproval
    ''' instantiates to load its parent time-off record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmployeeTimeOffs"
    End Function
End Class
