''' <summary>
''' Holds one timesheet row in memory: key and foreign-key Guids, period and entry dates, hour and
''' duration totals, a description and audit stamps, each behind a plain property. The functions
''' named after related records (employee, status, creator, modifier, account, period type) look
''' each one up from its id on first call and cache it in a private field. The constructor and the
''' overrides give this record type its table name, key field, id setter, table-level class name and
''' copy behaviour.
''' </summary>
Public Class Timesheet
    Inherits BaseRecord

    'local copy of member variables
    Private m_dtSubmittedOn As Date = #1/1/1900#
    ''' <summary>
    ''' Guid fields start as Guid.Empty until set. Date fields start at #1/1/1900#, the same value
    ''' the query code treats as "no date filter".
    ''' </summary>
    Private m_gudTimesheetId As Guid
    Private m_gudEmployeeId As Guid
    Private m_dtStartDate As Date = #1/1/1900#
    Private m_dtEndDate As Date = #1/1/1900#
    Private m_dtTimeEntryDate As Date = #1/1/1900#
    ''' <summary>
    ''' TotalHours and TotalDuration are separate fields; nothing here derives one from the other or
    ''' from the dates.
    ''' </summary>
    Private m_dcTotalHours As Decimal = 0
    Private m_strDescription As String = ""
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    Private m_dcTotalDuration As Decimal = 0
    Private m_gudTimesheetPeriodTypeId As Guid

    ''' <summary>
    ''' These are caches filled by the loader functions below. Once set, they are not refreshed if
    ''' the matching id property changes later.
    ''' </summary>
    Private m_objEmployee As Employee
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    Private m_objTimesheetPeriodType As TimesheetPeriodType

    'class properties
    Public Property SubmittedOn() As Date
        Get
            Return m_dtSubmittedOn
        End Get
        Set(value As Date)
            m_dtSubmittedOn = value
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
    Public Property EmployeeId() As Guid
        Get
            Return m_gudEmployeeId
        End Get
        Set(value As Guid)
            m_gudEmployeeId = value
        End Set
    End Property
    Public Property StartDate() As Date
        Get
            Return m_dtStartDate
        End Get
        Set(value As Date)
            m_dtStartDate = value
        End Set
    End Property
    Public Property EndDate() As Date
        Get
            Return m_dtEndDate
        End Get
        Set(value As Date)
            m_dtEndDate = value
        End Set
    End Property
    Public Property TimeEntryDate() As Date
        Get
            Return m_dtTimeEntryDate
        End Get
        Set(value As Date)
            m_dtTimeEntryDate = value
        End Set
    End Property
    Public Property TotalDuration() As Decimal
        Get
            Return m_dcTotalDuration
        End Get
        Set(value As Decimal)
            m_dcTotalDuration = value
        End Set
    End Property
    Public Property TotalHours() As Decimal
        Get
            Return m_dcTotalHours
        End Get
        Set(value As Decimal)
            m_dcTotalHours = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(value As String)
            m_strDescription = value
        End Set
    End Property
    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property
    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(value As Date)
            m_dtStatusChangeDate = value
        End Set
    End Property
    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(value As Date)
            m_dtCreationDate = value
        End Set
    End Property
    Public Property CreatedById() As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(value As Guid)
            m_gudCreatedById = value
        End Set
    End Property
    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(value As Date)
            m_dtModificationDate = value
        End Set
    End Property
    Public Property ModifyById() As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(value As Guid)
            m_gudModifyById = value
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

    Public Property TimesheetPeriodTypeId() As Guid
        Get
            Return m_gudTimesheetPeriodTypeId
        End Get
        Set(value As Guid)
            m_gudTimesheetPeriodTypeId = value
        End Set
    End Property

    ''' <summary>
    ''' On first call, this looks the employee up by EmployeeId through a new Employees collection
    ''' and keeps the result. Later calls return the cached object without a query. A Nothing result
    ''' is not cached, so the lookup repeats on the next call.
    ''' </summary>
    Public Function Employee() As Employee
        If (m_objEmployee Is Nothing) Then
            Dim objEmployees As New Employees
            m_objEmployee = objEmployees.GetById(m_gudEmployeeId.ToString())
        End If
        Employee = m_objEmployee
    End Function
    ''' <summary>
    ''' Utilities.GetStatus returns a list, and only its first element is used. If the list is
    ''' empty, the cache stays Nothing, so the function returns Nothing and queries again on the
    ''' next call.
    ''' </summary>
    Public Function Status() As Status
        If (m_objStatus Is Nothing) Then
            Dim arrStatuss As New ArrayList
            arrStatuss = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            If arrStatuss.Count > 0 Then
                m_objStatus = CType(arrStatuss(0), Status)
            End If
        End If
        Return m_objStatus
    End Function
    ''' <summary>
    ''' This follows the same pattern, keyed on CreatedById. ModifyBy below uses ModifyById with its
    ''' own cache field, so the two never share an object even when the ids are equal.
    ''' </summary>
    Public Function CreatedBy() As Employee
        If (m_objCreatedBy Is Nothing) Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString())
        End If
        CreatedBy = m_objCreatedBy
    End Function
    Public Function ModifyBy() As Employee
        If (m_objModifyBy Is Nothing) Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString())
        End If
        ModifyBy = m_objModifyBy
    End Function
    ''' <summary>
    ''' The account is loaded by AccountId through an Accounts collection and then cached, like the
    ''' other loaders.
    ''' </summary>
    Public Function Account() As Account
        If (m_objAccount Is Nothing) Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        Account = m_objAccount
    End Function
    ''' <summary>
    ''' The period type is loaded by TimesheetPeriodTypeId through a TimesheetPeriodTypes collection
    ''' and then cached.
    ''' </summary>
    Public Function TimesheetPeriodType() As TimesheetPeriodType
        If (m_objTimesheetPeriodType Is Nothing) Then
            Dim objTimesheetPeriodTypes As New TimesheetPeriodTypes
            m_objTimesheetPeriodType = objTimesheetPeriodTypes.GetById(m_gudTimesheetPeriodTypeId.ToString())
        End If
        TimesheetPeriodType = m_objTimesheetPeriodType
    End Function

    'overridden methods
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ' Routes a key supplied through the base type's SetId into TimesheetId.
        TimesheetId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a new Timesheet. Clone fills it only when bClone is True; otherwise the
    ''' caller gets a blank record with default field values.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCopy As New Timesheet
        If bClone Then
            Me.Clone(objCopy)
        End If
        Return objCopy
    End Function

    'public methods
    Public Overrides Function GetTableLevelClassName() As String
        ' This is the plural class name for this record type, the same name as the Timesheets
        ' collection that TimesheetAudit uses to load timesheets.
        Return "Timesheets"
    End Function

    'constructors

    Public Sub New()
        ' Stores the table name and primary-key field name in inherited fields for this record
        ' type.
        m_strTableName = "tblTimesheet"
        m_strPrimaryFieldName = "TimesheetId"
    End Sub
End Class
