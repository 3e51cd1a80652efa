''' <summary>
''' Holds one row of tblTimesheetDetail, keyed by TimesheetDetailId. It carries Guid links to a
''' timesheet, client, project, task, cost center, work type, status, absence type, account and the
''' employees who created and last modified it, plus billable, non-billable and total hours and
''' status, creation and modification dates. Each link has a function that loads the related object
''' on first call, through its collection class's GetById or, for status, Utilities.GetStatus, and
''' keeps it in a private field for later calls. SetId, Copy and GetTableLevelClassName override
''' BaseRecord members.
''' </summary>
Public Class TimesheetDetail
    Inherits BaseRecord

    Private m_gudTimesheetDetailId As Guid
    Private m_gudTimesheetId As Guid
    Private m_gudClientId As Guid
    Private m_gudProjectId As Guid
    Private m_gudTaskId As Guid
    Private m_gudCostCenterId As Guid
    Private m_gudWorkTypeId As Guid
    ''' <summary>
    ''' Hours start at zero and dates at #1/1/1900#, the same value the audit search treats as no
    ''' date.
    ''' </summary>
    Private m_dcBillableHours As Decimal = 0
    Private m_dcNonBillableHours As Decimal = 0
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    Private m_gudAbsenceTypeId As Guid
    ''' <summary>
    ''' TotalDuration is stored as given. Nothing here keeps it equal to the sum of billable and
    ''' non-billable hours.
    ''' </summary>
    Private m_dcTotalDuration As Decimal = 0

    ''' <summary>
    ''' Cache for the related objects, each filled by its lookup function on first use. None is
    ''' cleared when its id property is set, so after ProjectId changes, Project() still returns the
    ''' earlier project if that one was already loaded.
    ''' </summary>
    Private m_objTimesheet As Timesheet
    Private m_objClient As Client
    Private m_objProject As Project
    Private m_objTask As Task
    Private m_objCostCenter As CostCenter
    Private m_objWorkType As WorkingType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
    Private m_objAbsenceType As AbsenceType

    ''' <summary>
    ''' Table and key column names for this record type are set here, after the base constructor has
    ''' run.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_strTableName = "tblTimesheetDetail"
        m_strPrimaryFieldName = "TimesheetDetailId"
    End Sub

#Region "Table Fields"
    Public Property TimesheetDetailId() As Guid
        Get
            Return m_gudTimesheetDetailId
        End Get
        Set(value As Guid)
            m_gudTimesheetDetailId = value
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

    Public Property AbsenceTypeId() As Guid
        Get
            Return m_gudAbsenceTypeId
        End Get
        Set(value As Guid)
            m_gudAbsenceTypeId = value
        End Set
    End Property

    Public Property ClientId() As Guid
        Get
            Return m_gudClientId
        End Get
        Set(value As Guid)
            m_gudClientId = value
        End Set
    End Property

    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(value As Guid)
            m_gudProjectId = value
        End Set
    End Property

    Public Property TaskId() As Guid
        Get
            Return m_gudTaskId
        End Get
        Set(value As Guid)
            m_gudTaskId = value
        End Set
    End Property

    Public Property CostCenterId() As Guid
        Get
            Return m_gudCostCenterId
        End Get
        Set(value As Guid)
            m_gudCostCenterId = value
        End Set
    End Property

    Public Property WorkTypeId() As Guid
        Get
            Return m_gudWorkTypeId
        End Get
        Set(value As Guid)
            m_gudWorkTypeId = value
        End Set
    End Property

    Public Property BillableHours() As Decimal
        Get
            Return m_dcBillableHours
        End Get
        Set(value As Decimal)
            m_dcBillableHours = value
        End Set
    End Property

    Public Property NonBillableHours() As Decimal
        Get
            Return m_dcNonBillableHours
        End Get
        Set(value As Decimal)
            m_dcNonBillableHours = value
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

    Public Property StatusId() As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property

    ''' <summary>
    ''' Dates are plain DateTime values, not nullable ones, so an unset date holds #1/1/1900#.
    ''' </summary>
    Public Property StatusChangeDate() As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property

    Public Property CreationDate() As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(value As DateTime)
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

    Public Property ModificationDate() As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(value As DateTime)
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
#End Region

#Region "Object Functions"
    ''' <summary>
    ''' Loads the parent timesheet on first call by passing the Guid as text to Timesheets.GetById,
    ''' then reuses the cached object. If the lookup gives Nothing, the next call queries again. The
    ''' lookup functions below follow the same pattern, each with its own collection class.
    ''' </summary>
    Function Timesheet() As Timesheet
        If m_objTimesheet Is Nothing Then
            Dim Timesheets As New Timesheets
            m_objTimesheet = Timesheets.GetById(m_gudTimesheetId.ToString)
        End If
        Return m_objTimesheet
    End Function

    Function Client() As Client
        If m_objClient Is Nothing Then
            Dim Clients As New Clients
            m_objClient = Clients.GetById(m_gudClientId.ToString)
        End If
        Return m_objClient
    End Function
    Function AbsenceType() As AbsenceType
        If m_objAbsenceType Is Nothing Then
            Dim AbsenceTypes As New AbsenceTypes
            m_objAbsenceType = AbsenceTypes.GetById(m_gudAbsenceTypeId.ToString)
        End If
        Return m_objAbsenceType
    End Function

    Function Project() As Project
        If m_objProject Is Nothing Then
            Dim Projects As New Projects
            m_objProject = Projects.GetById(m_gudProjectId.ToString)
        End If
        Return m_objProject
    End Function

    Function Task() As Task
        If m_objTask Is Nothing Then
            Dim Tasks As New Tasks
            m_objTask = Tasks.GetById(m_gudTaskId.ToString)
        End If
        Return m_objTask
    End Function

    Function CostCenter() As CostCenter
        If m_objCostCenter Is Nothing Then
            Dim CostCenters As New CostCenters
            m_objCostCenter = CostCenters.GetById(m_gudCostCenterId.ToString)
        End If
        Return m_objCostCenter
    End Function

    ''' <summary>
    ''' The work type link uses the WorkingType class and its WorkingTypes collection, not names
    ''' built from WorkType.
    ''' </summary>
    Function WorkType() As WorkingType
        If m_objWorkType Is Nothing Then
            Dim WorkingTypes As New WorkingTypes
            m_objWorkType = WorkingTypes.GetById(m_gudWorkTypeId.ToString)
        End If
        Return m_objWorkType
    End Function

    ''' <summary>
    ''' Status is fetched through Utilities.GetStatus with the id and fixed flags, and the first
    ''' returned item is kept. An empty result leaves the field Nothing, so the lookup runs again on
    ''' the next call.
    ''' </summary>
    Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objData As New ArrayList
            objData = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objData.Count > 0 Then
                m_objStatus = objData(0)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' CreatedBy and ModifyBy both load Employee objects but cache them separately, so the same
    ''' employee may be loaded twice.
    ''' </summary>
    Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim Employees As New Employees
            m_objCreatedBy = Employees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim Employees As New Employees
            m_objModifyBy = Employees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim Accounts As New Accounts
            m_objAccount = Accounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

    ''' <summary>
    ''' Sets the key through TimesheetDetailId, so a Guid given to this BaseRecord override becomes
    ''' this record's primary key.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        TimesheetDetailId = PKId
    End Sub
    ''' <summary>
    ''' Always returns a new TimesheetDetail. Only when bClone is True is that record passed to the
    ''' base Clone; otherwise the caller gets a blank record with default values and an empty
    ''' related-object cache.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewTimesheetDetail As New TimesheetDetail
        If bClone = True Then
            Clone(objNewTimesheetDetail)
        End If
        Return objNewTimesheetDetail
    End Function

    ''' <summary>
    ''' Returns, as plain text, the name of the collection class that pairs with this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "TimesheetDetails"
    End Function
#End Region

End Class
