''' <summary>
'''This is class file that contains SQL for database table - tblWorkingDayType
''' </summary>

Public Class WorkingDayType
    Inherits BaseRecord

    #Region " Class Level Variable(s) "

    ''' <summary>
    ''' Backing fields for the properties below. Guid fields start as Guid.Empty and strings as
    ''' empty text. The id fields for the period type, week start day, status, creator, modifier and
    ''' account are what the lazy loaders further down pass to their lookups.
    ''' </summary>
    Private m_gudWorkingDayTypeId As Guid
    Private m_strName As String = ""
    Private m_intHoursPerDay As Integer = 0
    Private m_intMinimumHoursPerDay As Integer = 0
    Private m_intMaximumHoursPerDay As Integer = 0
    Private m_intMinimumHoursPerPeriod As Integer = 0
    Private m_intMaximumHoursPerPeriod As Integer = 0
    Private m_intMinimumPercentagePerDay As Integer = 0
    Private m_intMaximumPercentagePerDay As Integer = 0
    Private m_intMinimumPercentagePerPeriod As Integer = 0
    Private m_intMaximumPercentagePerPeriod As Integer = 0
    Private m_intTimesheetOverdue As Integer = 0
    Private m_intLockPreviousTimesheetPeriods As Integer = 0
    Private m_intLockNextTimesheetPeriods As Integer = 0
    Private m_intLockAllPeriodExceptPrevious As Integer = 0
    Private m_intLockAllPeriodExceptNext As Integer = 0
    Private m_intLockPreviousNextTimesheetsOn As Integer = 0
    Private m_gudTimesheetPeriodTypeId As Guid
    Private m_gudWeekStartDayId As Guid
    Private m_bLockAllPreviousTimesheets As Boolean = False
    Private m_bLockAllNextTimesheets As Boolean = False
    Private m_bEnableBalanceValidationForTimeOff As Boolean = False
    Private m_bWorkingDayMonday As Boolean = False
    Private m_bWorkingDayTuesday As Boolean = False
    Private m_bWorkingDayWednesday As Boolean = False
    Private m_bWorkingDayThursday As Boolean = False
    Private m_bWorkingDayFriday As Boolean = False
    Private m_bWorkingDaySaturday As Boolean = False
    Private m_bWorkingDaySunday As Boolean = False
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' The three date fields start at a fixed literal rather than Date.MinValue, so an instance
    ''' whose dates were never assigned reads back that literal.
    ''' </summary>
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Cached related objects, each Nothing until its matching loader method is first called. No
    ''' property setter clears them, so changing an id after a load leaves the old object cached.
    ''' </summary>
    Private m_objTimesheetPeriodType As TimesheetPeriodType
    Private m_objWeekStartDay As WeekDay
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    #End Region

    #Region " Class Constructor(s) "

    ''' <summary>
    ''' WorkingDayTypes passes a new instance of this class to its base constructor, so this runs
    ''' whenever that table class is built. The base constructor must run first, and then the table
    ''' and key names are set for the base to read back through GetTableName and
    ''' GetPrimaryFieldName.
    ''' </summary>
    Public Sub New()

         MyBase.New()

        'set record attributes
        'name of the database table
        MyBase.m_strTableName = "tblWorkingDayType"
        'name of the primary key field
        MyBase.m_strPrimaryFieldName = "WorkingDayTypeId"

    End Sub

    #End Region

    #Region " Class Propertie(s) "
    Public Property WorkingDayTypeId() As Guid
        Get
            Return m_gudWorkingDayTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudWorkingDayTypeId = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property
    ''' <summary>
    ''' The hour and percentage limits are plain Integer values stored exactly as given. Nothing
    ''' here checks that a minimum stays at or below its maximum, or that a percentage stays within
    ''' any range.
    ''' </summary>
    Public Property HoursPerDay() As Integer
        Get
            Return m_intHoursPerDay
        End Get
        Set(ByVal value As Integer)
            m_intHoursPerDay = value
        End Set
    End Property
    Public Property MinimumHoursPerDay() As Integer
        Get
            Return m_intMinimumHoursPerDay
        End Get
        Set(ByVal value As Integer)
            m_intMinimumHoursPerDay = value
        End Set
    End Property
    Public Property MaximumHoursPerDay() As Integer
        Get
            Return m_intMaximumHoursPerDay
        End Get
        Set(ByVal value As Integer)
            m_intMaximumHoursPerDay = value
        End Set
    End Property
    Public Property MinimumHoursPerPeriod() As Integer
        Get
            Return m_intMinimumHoursPerPeriod
        End Get
        Set(ByVal value As Integer)
            m_intMinimumHoursPerPeriod = value
        End Set
    End Property
    Public Property MaximumHoursPerPeriod() As Integer
        Get
            Return m_intMaximumHoursPerPeriod
        End Get
        Set(ByVal value As Integer)
            m_intMaximumHoursPerPeriod = value
        End Set
    End Property
    Public Property MinimumPercentagePerDay() As Integer
        Get
            Return m_intMinimumPercentagePerDay
        End Get
        Set(ByVal value As Integer)
            m_intMinimumPercentagePerDay = value
        End Set
    End Property
    Public Property MaximumPercentagePerDay() As Integer
        Get
            Return m_intMaximumPercentagePerDay
        End Get
        Set(ByVal value As Integer)
            m_intMaximumPercentagePerDay = value
        End Set
    End Property
    Public Property MinimumPercentagePerPeriod() As Integer
        Get
            Return m_intMinimumPercentagePerPeriod
        End Get
        Set(ByVal value As Integer)
            m_intMinimumPercentagePerPeriod = value
        End Set
    End Property
    Public Property MaximumPercentagePerPeriod() As Integer
        Get
            Return m_intMaximumPercentagePerPeriod
        End Get
        Set(ByVal value As Integer)
            m_intMaximumPercentagePerPeriod = value
        End Set
    End Property
    Public Property TimesheetOverdue() As Integer
        Get
            Return m_intTimesheetOverdue
        End Get
        Set(ByVal value As Integer)
            m_intTimesheetOverdue = value
        End Set
    End Property
    ''' <summary>
    ''' The lock settings come in two shapes: these Integer values, and the Boolean
    ''' LockAllPreviousTimesheets and LockAllNextTimesheets further down. The setters keep them
    ''' independent and do not reconcile one with the other.
    ''' </summary>
    Public Property LockPreviousTimesheetPeriods() As Integer
        Get
            Return m_intLockPreviousTimesheetPeriods
        End Get
        Set(ByVal value As Integer)
            m_intLockPreviousTimesheetPeriods = value
        End Set
    End Property
    Public Property LockNextTimesheetPeriods() As Integer
        Get
            Return m_intLockNextTimesheetPeriods
        End Get
        Set(ByVal value As Integer)
            m_intLockNextTimesheetPeriods = value
        End Set
    End Property
    Public Property LockAllPeriodExceptPrevious() As Integer
        Get
            Return m_intLockAllPeriodExceptPrevious
        End Get
        Set(ByVal value As Integer)
            m_intLockAllPeriodExceptPrevious = value
        End Set
    End Property
    Public Property LockAllPeriodExceptNext() As Integer
        Get
            Return m_intLockAllPeriodExceptNext
        End Get
        Set(ByVal value As Integer)
            m_intLockAllPeriodExceptNext = value
        End Set
    End Property
    Public Property LockPreviousNextTimesheetsOn() As Integer
        Get
            Return m_intLockPreviousNextTimesheetsOn
        End Get
        Set(ByVal value As Integer)
            m_intLockPreviousNextTimesheetsOn = value
        End Set
    End Property
    ''' <summary>
    ''' This id is read only by TimesheetPeriodType(), and only on the first call while nothing is
    ''' cached.
    ''' </summary>
    Public Property TimesheetPeriodTypeId() As Guid
        Get
            Return m_gudTimesheetPeriodTypeId
        End Get
        Set(ByVal value As Guid)
            m_gudTimesheetPeriodTypeId = value
        End Set
    End Property
    ''' <summary>
    ''' This id is read only by WeekStartDay(), which looks it up through WeekDays.
    ''' </summary>
    Public Property WeekStartDayId() As Guid
        Get
            Return m_gudWeekStartDayId
        End Get
        Set(ByVal value As Guid)
            m_gudWeekStartDayId = value
        End Set
    End Property
    Public Property LockAllPreviousTimesheets() As Boolean
        Get
            Return m_bLockAllPreviousTimesheets
        End Get
        Set(ByVal value As Boolean)
            m_bLockAllPreviousTimesheets = value
        End Set
    End Property
    Public Property LockAllNextTimesheets() As Boolean
        Get
            Return m_bLockAllNextTimesheets
        End Get
        Set(ByVal value As Boolean)
            m_bLockAllNextTimesheets = value
        End Set
    End Property
    Public Property EnableBalanceValidationForTimeOff() As Boolean
        Get
            Return m_bEnableBalanceValidationForTimeOff
        End Get
        Set(ByVal value As Boolean)
            m_bEnableBalanceValidationForTimeOff = value
        End Set
    End Property
    ''' <summary>
    ''' Each of the seven weekday flags defaults to False and is set on its own. A new instance
    ''' therefore has no working day marked until a caller or the load sets them.
    ''' </summary>
    Public Property WorkingDayMonday() As Boolean
        Get
            Return m_bWorkingDayMonday
        End Get
        Set(ByVal value As Boolean)
            m_bWorkingDayMonday = value
        End Set
    End Property
    Public Property WorkingDayTuesday() As Boolean
        Get
            Return m_bWorkingDayTuesday
        End Get
        Set(ByVal value As Boolean)
            m_bWorkingDayTuesday = value
        End Set
    End Property
    Public Property WorkingDayWednesday() As Boolean
        Get
            Return m_bWorkingDayWednesday
        End Get
        Set(ByVal value As Boolean)
            m_bWorkingDayWednesday = value
        End Set
    End Property
    Public Property WorkingDayThursday() As Boolean
        Get
            Return m_bWorkingDayThursday
        End Get
        Set(ByVal value As Boolean)
            m_bWorkingDayThursday = value
        End Set
    End Property
    Public Property WorkingDayFriday() As Boolean
        Get
            Return m_bWorkingDayFriday
        End Get
        Set(ByVal value As Boolean)
            m_bWorkingDayFriday = value
        End Set
    End Property
    Public Property WorkingDaySaturday() As Boolean
        Get
            Return m_bWorkingDaySaturday
        End Get
        Set(ByVal value As Boolean)
            m_bWorkingDaySaturday = value
        End Set
    End Property
    Public Property WorkingDaySunday() As Boolean
        Get
            Return m_bWorkingDaySunday
        End Get
        Set(ByVal value As Boolean)
            m_bWorkingDaySunday = value
        End Set
    End Property
    ''' <summary>
    ''' This id is read only by Status(), which looks it up through Utilities.GetStatus rather than
    ''' through a table class.
    ''' </summary>
    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal value As Guid)
            m_gudStatusId = value
        End Set
    End Property
    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal value As Date)
            m_dtStatusChangeDate = value
        End Set
    End Property
    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal value As Date)
            m_dtCreationDate = value
        End Set
    End Property
    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal value As Guid)
            m_gudCreatedById = value
        End Set
    End Property
    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal value As Date)
            m_dtModificationDate = value
        End Set
    End Property
    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal value As Guid)
            m_gudModifyById = value
        End Set
    End Property
    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    #End Region

    #Region " Class Object Methods "
    ''' <summary>
    ''' Lazy loader for the period type. The first call creates a TimesheetPeriodTypes table object
    ''' and fetches by the string form of TimesheetPeriodTypeId, and later calls return the cached
    ''' object without a new query.
    ''' </summary>
    Public Function TimesheetPeriodType() As TimesheetPeriodType

        ' The cache is tested by IsNothing. If GetById returns Nothing, the field stays empty and
        ' the next call queries again.
        If IsNothing(m_objTimesheetPeriodType) Then
            Dim objTimesheetPeriodTypes As New TimesheetPeriodTypes
            m_objTimesheetPeriodType = objTimesheetPeriodTypes.GetById(m_gudTimesheetPeriodTypeId.ToString())
        End If

        Return m_objTimesheetPeriodType
    End Function
    ''' <summary>
    ''' Follows the same lazy pattern as TimesheetPeriodType(), but goes through WeekDays with
    ''' WeekStartDayId. The result is cached in m_objWeekStartDay until this instance is discarded.
    ''' </summary>
    Public Function WeekStartDay() As WeekDay

        If IsNothing(m_objWeekStartDay) Then
            Dim objWeekDays As New WeekDays
            m_objWeekStartDay = objWeekDays.GetById(m_gudWeekStartDayId.ToString())
        End If

        Return m_objWeekStartDay
    End Function
    ''' <summary>
    ''' Lazy loader for the status. Unlike the other loaders, it receives a list and keeps only the
    ''' first element.
    ''' </summary>
    Public Function Status() As Status

        If IsNothing(m_objStatus) Then
            Dim arrStatuss As New ArrayList
            arrStatuss = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            ' An empty list leaves m_objStatus as Nothing, so this call returns Nothing and the
            ' next call runs the lookup again.
            If arrStatuss.Count > 0 Then
                m_objStatus = arrStatuss.Item(0)
            End If
        End If

        Return m_objStatus
    End Function
    ''' <summary>
    ''' CreatedBy() and ModifyBy() each build their own Employees object and keep separate caches.
    ''' If both ids are equal, two queries still run and two distinct Employee instances are held.
    ''' </summary>
    Public Function CreatedBy() As Employee

        If IsNothing(m_objCreatedBy) Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString())
        End If

        Return m_objCreatedBy
    End Function
    ''' <summary>
    ''' Reads ModifyById, not CreatedById. Swapping the two here would report the wrong employee for
    ''' an edit.
    ''' </summary>
    Public Function ModifyBy() As Employee

        If IsNothing(m_objModifyBy) Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString())
        End If

        Return m_objModifyBy
    End Function
    ''' <summary>
    ''' Same lazy pattern for the account. It fetches through Accounts by the string form of
    ''' AccountId and caches the result in m_objAccount.
    ''' </summary>
    Public Function Account() As Account

        If IsNothing(m_objAccount) Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If

        Return m_objAccount
    End Function

    #End Region

    #Region " Class Method(s) "

    ''' <summary>
    ''' Overrides the BaseRecord.SetId
    ''' sets the Id of this object instance
    ''' </summary>
    ''' <param name="PKId">Guid Id</param>
    Public Overrides Sub SetId(PKId As Guid)
        ' The base record code can assign a new key through this override without knowing the
        ' concrete type. Routing it through the WorkingDayTypeId property keeps the key in the one
        ' field that the property reads.
        WorkingDayTypeId = PKId
    End Sub
    ''' <summary>
    ''' Overrides the basc Copy Method to make a copy if the object
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object

        ' Creating a fresh WorkingDayType runs the constructor, so the copy already carries the
        ' table and primary key names before anything else is copied.
        Dim objThisObject As New WorkingDayType
        ' With bClone False, which is the default, the returned object holds only constructor
        ' defaults: an empty Guid key, empty Name, zeros, False flags and the default dates. None
        ' of this instance's values are carried over.
        If bClone Then
            Call Clone(objThisObject) 'Copy ThisObject into the new WorkingDayType
        End If

        Return objThisObject

    End Function
    ''' <summary>
    ''' Returns the name of the table level class
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        ' This name matches the WorkingDayTypes class in the same project, the BaseTable subclass
        ' that is constructed around a WorkingDayType.
        Return "WorkingDayTypes"
    End Function

    #End Region

End Class
