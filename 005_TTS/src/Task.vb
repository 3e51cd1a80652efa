' Holds one row of the tblTask table as a record object: each column is a private field with a
' default, exposed through a plain get/set property, and the constructor tells BaseRecord the
' table and key column names. Related rows such as the project, parent task, milestone, types,
' currencies, employees, account and statuses are loaded on first request from the matching
' collection classes by the stored Guid, then cached in this object, so changing an id property
' afterwards does not refresh an object already loaded. SetId, Copy and GetTableLevelClassName are
' the overrides BaseRecord relies on for key assignment, new instances and the collection class
' name.
#Region "Imports"

Option Strict Off
Imports System.Data.SqlClient

#End Region

''' <summary>
''' Database table Tasks contains list of all Tasks
''' </summary>

Public Class Task
    Inherits BaseRecord

#Region "Member Variables..."

    ''' <summary>
    ''' Primary key of tblTask; being a Guid structure it starts as Guid.Empty until a caller or
    ''' SetId assigns it.
    ''' </summary>
    Private m_gudTaskId As System.Guid
    ''' <summary>
    ''' Integer ID column stored next to the Guid key; starts at 0.
    ''' </summary>
    Private m_intID As Integer = 0
    Private m_gudProjectId As System.Guid
    Private m_gudParentTaskId As System.Guid
    Private m_gudMilestoneId As System.Guid
    Private m_strTaskCode As String = ""
    Private m_strTaskName As String = ""
    Private m_strTaskDesciption As String = ""
    Private m_gudTaskTypeId As System.Guid
    Private m_intDuration As Integer = 0
    ''' <summary>
    ''' Byte matches the tinyint column, so as far as this class is concerned the percentage can
    ''' range from 0 to 255.
    ''' </summary>
    Private m_byCompletedPersentage As Byte = 0
    ''' <summary>
    ''' Every date field starts at 1 January 1900 rather than at the Date type's own default, so an
    ''' unset date reads as that day.
    ''' </summary>
    Private m_dtStartDate As Date = New Date(1900, 1, 1)
    Private m_dtDueDate As Date = New Date(1900, 1, 1)
    Private m_gudTaskStatusId As System.Guid
    Private m_gudPriorityId As System.Guid
    ''' <summary>
    ''' The Boolean fields are initialised from the literal 0, which converts to False under Option
    ''' Strict Off.
    ''' </summary>
    Private m_bAllEmployeeTask As Boolean = 0
    Private m_bAllProjectTask As Boolean = 0
    Private m_bCompleted As Boolean = 0
    Private m_bParentTask As Boolean = 0
    Private m_bBillable As Boolean = 0
    ''' <summary>
    ''' Holds a Guid despite its prefix, and backs EstimatedCostCurrencyId like the other currency
    ''' keys.
    ''' </summary>
    Private m_intEstimatedCostCurrencyId As System.Guid
    Private m_dcEstimatedCost As Decimal = 0
    Private m_intEstimatedTime As Integer = 0
    Private m_gudWorkTypeId As System.Guid
    Private m_gudEmployeeRateCurrencyId As System.Guid
    Private m_dcEmployeeRate As Decimal = 0
    Private m_gudBillingRateCurrencyId As System.Guid
    Private m_dcBillingRate As Decimal = 0
    Private m_dtBillingRateStartDate As Date = New Date(1900, 1, 1)
    Private m_dtBillingRateEndDate As Date = New Date(1900, 1, 1)
    Private m_gudStatusId As System.Guid
    Private m_dtStatusChangeDate As Date = New Date(1900, 1, 1)
    Private m_dtCreationDate As Date = New Date(1900, 1, 1)
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As Date = New Date(1900, 1, 1)
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid
    ''' <summary>
    ''' Predecessors are kept as one free-text value; this class neither parses nor checks it.
    ''' </summary>
    Private m_strPredecessorID As String = ""

    ''' <summary>
    ''' Caches for the lookup functions below: each starts as Nothing and is filled on first call,
    ''' so a lookup that yields Nothing is simply repeated on the next call.
    ''' </summary>
    Private m_objProject As Project
    Private m_objParentTask As Task
    Private m_objMilestone As ProjectMilestone
    Private m_objTaskType As TaskType
    ''' <summary>
    ''' TaskStatus and Status both hold a Status but come from different id fields and different
    ''' lookups, so they are cached apart.
    ''' </summary>
    Private m_objTaskStatus As Status
    Private m_objPriority As Priority
    Private m_objWorkType As WorkingType
    Private m_objEmployeeRateCurrency As Currency
    Private m_objBillingRateCurrency As Currency
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

    ''' <summary>
    ''' Only the table and key names are given to BaseRecord; all column values keep the defaults
    ''' declared above.
    ''' </summary>
    Public Sub New()

        MyBase.m_strTableName = "tblTask"
        MyBase.m_strPrimaryFieldName = "TaskId"

    End Sub

#Region "Table Field Properties..."

    ' TaskId uniqueidentifier

    Public Property TaskId() As System.Guid
        Get
            Return m_gudTaskId
        End Get
        Set(ByVal Value As System.Guid)
            ' SetId writes through this setter too, so both paths change the same field.
            m_gudTaskId = Value
        End Set
    End Property

    ' ID int

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property

    ' ProjectId uniqueidentifier

    Public Property ProjectId() As System.Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudProjectId = Value
        End Set
    End Property

    ' ParentTaskId uniqueidentifier

    Public Property ParentTaskId() As System.Guid
        Get
            Return m_gudParentTaskId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudParentTaskId = Value
        End Set
    End Property

    ' MilestoneId uniqueidentifier

    Public Property MilestoneId() As System.Guid
        Get
            Return m_gudMilestoneId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudMilestoneId = Value
        End Set
    End Property

    ' TaskCode nvarchar

    Public Property TaskCode() As String
        Get
            Return m_strTaskCode
        End Get
        Set(ByVal Value As String)
            m_strTaskCode = Value
        End Set
    End Property

    '   PredecessorID nvarchar
    Public Property PredecessorID() As String
        Get
            Return m_strPredecessorID
        End Get
        Set(ByVal Value As String)
            ' Stored exactly as given; any list format is left to callers.
            m_strPredecessorID = Value
        End Set
    End Property

    ' TaskName nvarchar

    Public Property TaskName() As String
        Get
            Return m_strTaskName
        End Get
        Set(ByVal Value As String)
            m_strTaskName = Value
        End Set
    End Property

    ' TaskDesciption nvarchar

    Public Property TaskDesciption() As String
        Get
            Return m_strTaskDesciption
        End Get
        Set(ByVal Value As String)
            m_strTaskDesciption = Value
        End Set
    End Property

    ' TaskTypeId uniqueidentifier

    Public Property TaskTypeId() As System.Guid
        Get
            Return m_gudTaskTypeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudTaskTypeId = Value
        End Set
    End Property

    ' Duration int

    Public Property Duration() As Integer
        Get
            Return m_intDuration
        End Get
        Set(ByVal Value As Integer)
            m_intDuration = Value
        End Set
    End Property

    ' CompletedPersentage tinyint

    Public Property CompletedPersentage() As Byte
        Get
            Return m_byCompletedPersentage
        End Get
        Set(ByVal Value As Byte)
            ' A caller passing an Integer above 255 fails in the Byte conversion before this
            ' setter runs.
            m_byCompletedPersentage = Value
        End Set
    End Property

    ' StartDate date

    Public Property StartDate() As Date
        Get
            Return m_dtStartDate
        End Get
        Set(ByVal Value As Date)
            m_dtStartDate = Value
        End Set
    End Property

    ' DueDate date

    Public Property DueDate() As Date
        Get
            Return m_dtDueDate
        End Get
        Set(ByVal Value As Date)
            m_dtDueDate = Value
        End Set
    End Property

    ' TaskStatusId uniqueidentifier

    Public Property TaskStatusId() As System.Guid
        Get
            Return m_gudTaskStatusId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudTaskStatusId = Value
        End Set
    End Property

    ' PriorityId uniqueidentifier

    Public Property PriorityId() As System.Guid
        Get
            Return m_gudPriorityId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudPriorityId = Value
        End Set
    End Property

    ' AllEmployeeTask bit

    Public Property AllEmployeeTask() As Boolean
        Get
            Return m_bAllEmployeeTask
        End Get
        Set(ByVal Value As Boolean)
            m_bAllEmployeeTask = Value
        End Set
    End Property

    ' AllProjectTask bit

    Public Property AllProjectTask() As Boolean
        Get
            Return m_bAllProjectTask
        End Get
        Set(ByVal Value As Boolean)
            m_bAllProjectTask = Value
        End Set
    End Property

    ' Completed bit

    Public Property Completed() As Boolean
        Get
            Return m_bCompleted
        End Get
        Set(ByVal Value As Boolean)
            ' Completed is stored apart from CompletedPersentage; setting one does not update the
            ' other.
            m_bCompleted = Value
        End Set
    End Property

    ' ParentTask bit

    Public Property ParentTask() As Boolean
        Get
            Return m_bParentTask
        End Get
        Set(ByVal Value As Boolean)
            ' ParentTask is only a flag; the parent row itself comes from ParentTaskId through
            ' objParentTask.
            m_bParentTask = Value
        End Set
    End Property

    ' Billable bit

    Public Property Billable() As Boolean
        Get
            Return m_bBillable
        End Get
        Set(ByVal Value As Boolean)
            m_bBillable = Value
        End Set
    End Property

    ' EstimatedCostCurrencyId uniqueidentifier

    Public Property EstimatedCostCurrencyId() As System.Guid
        Get
            Return m_intEstimatedCostCurrencyId
        End Get
        Set(ByVal Value As System.Guid)
            m_intEstimatedCostCurrencyId = Value
        End Set
    End Property

    ' EstimatedCost decimal

    Public Property EstimatedCost() As Decimal
        Get
            Return m_dcEstimatedCost
        End Get
        Set(ByVal Value As Decimal)
            m_dcEstimatedCost = Value
        End Set
    End Property

    ' EstimatedTime int

    Public Property EstimatedTime() As Integer
        Get
            Return m_intEstimatedTime
        End Get
        Set(ByVal Value As Integer)
            m_intEstimatedTime = Value
        End Set
    End Property

    ' WorkTypeId uniqueidentifier

    Public Property WorkTypeId() As System.Guid
        Get
            Return m_gudWorkTypeId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudWorkTypeId = Value
        End Set
    End Property

    ' EmployeeRateCurrencyId uniqueidentifier

    Public Property EmployeeRateCurrencyId() As System.Guid
        Get
            Return m_gudEmployeeRateCurrencyId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudEmployeeRateCurrencyId = Value
        End Set
    End Property

    ' EmployeeRate decimal

    Public Property EmployeeRate() As Decimal
        Get
            Return m_dcEmployeeRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcEmployeeRate = Value
        End Set
    End Property

    ' BillingRateCurrencyId uniqueidentifier

    Public Property BillingRateCurrencyId() As System.Guid
        Get
            Return m_gudBillingRateCurrencyId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudBillingRateCurrencyId = Value
        End Set
    End Property

    ' BillingRate decimal

    Public Property BillingRate() As Decimal
        Get
            Return m_dcBillingRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcBillingRate = Value
        End Set
    End Property

    ' BillingRateStartDate date

    Public Property BillingRateStartDate() As Date
        Get
            Return m_dtBillingRateStartDate
        End Get
        Set(ByVal Value As Date)
            m_dtBillingRateStartDate = Value
        End Set
    End Property

    ' BillingRateEndDate date

    Public Property BillingRateEndDate() As Date
        Get
            Return m_dtBillingRateEndDate
        End Get
        Set(ByVal Value As Date)
            m_dtBillingRateEndDate = Value
        End Set
    End Property

    ' StatusId uniqueidentifier

    Public Property StatusId() As System.Guid
        Get
            Return m_gudStatusId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudStatusId = Value
        End Set
    End Property

    ' StatusChangeDate date

    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    ' CreationDate date

    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
            ' CreationDate and ModificationDate are plain fields; nothing in this class stamps
            ' them when the record changes.
            m_dtCreationDate = Value
        End Set
    End Property

    ' CreatedById uniqueidentifier

    Public Property CreatedById() As System.Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudCreatedById = Value
        End Set
    End Property

    ' ModificationDate date

    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
            m_dtModificationDate = Value
        End Set
    End Property

    ' ModifyById uniqueidentifier

    Public Property ModifyById() As System.Guid
        Get
            Return m_gudModifyById
        End Get
        Set(ByVal Value As System.Guid)
            m_gudModifyById = Value
        End Set
    End Property

    ' AccountId uniqueidentifier

    Public Property AccountId() As System.Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudAccountId = Value
        End Set
    End Property

#End Region

#Region "Referential Integrity Functions..."

    Function Project() As Project
        ' The first call passes ProjectId as text to Projects.GetById, and the result is reused on
        ' every later call.
        If m_objProject Is Nothing Then
            Dim objProjects As New Projects
            m_objProject = objProjects.GetById(m_gudProjectId.ToString)
        End If
        Return m_objProject
    End Function

    ''' <summary>
    ''' A Boolean property already uses the name ParentTask, so this loader has its own name; it
    ''' fetches the parent row by ParentTaskId through Tasks.GetById, yielding a second Task that
    ''' caches its own relations.
    ''' </summary>
    Function objParentTask() As Task
        If m_objParentTask Is Nothing Then
            Dim objTasks As New Tasks
            m_objParentTask = objTasks.GetById(m_gudParentTaskId.ToString)
        End If
        Return m_objParentTask
    End Function

    ''' <summary>
    ''' The milestone comes from ProjectMilestones keyed only by MilestoneId; ProjectId is not
    ''' consulted.
    ''' </summary>
    Function Milestone() As ProjectMilestone
        If m_objMilestone Is Nothing Then
            Dim objProjectMilestones As New ProjectMilestones
            m_objMilestone = objProjectMilestones.GetById(m_gudMilestoneId.ToString)
        End If
        Return m_objMilestone
    End Function

    Function TaskType() As TaskType
        If m_objTaskType Is Nothing Then
            Dim objTaskTypes As New TaskTypes
            m_objTaskType = objTaskTypes.GetById(m_gudTaskTypeId.ToString)
        End If
        Return m_objTaskType
    End Function

    ''' <summary>
    ''' Fetched through Statuss.GetById by TaskStatusId, unlike Status below, which uses StatusId
    ''' and Utilities.GetStatus.
    ''' </summary>
    Function TaskStatus() As Status
        If m_objTaskStatus Is Nothing Then
            Dim objStatuss As New Statuss
            m_objTaskStatus = objStatuss.GetById(m_gudTaskStatusId.ToString)
        End If
        Return m_objTaskStatus
    End Function

    Function Priority() As Priority
        If m_objPriority Is Nothing Then
            Dim objPrioritys As New Prioritys
            m_objPriority = objPrioritys.GetById(m_gudPriorityId.ToString)
        End If
        Return m_objPriority
    End Function

    Function WorkType() As WorkingType
        If m_objWorkType Is Nothing Then
            Dim objWorkingTypes As New WorkingTypes
            ' Returns a WorkingType from WorkingTypes, keyed by WorkTypeId.
            m_objWorkType = objWorkingTypes.GetById(m_gudWorkTypeId.ToString)
        End If
        Return m_objWorkType
    End Function

    ''' <summary>
    ''' EmployeeRateCurrency and BillingRateCurrency both query Currencys, but each caches its own
    ''' result, so two equal ids still mean two lookups.
    ''' </summary>
    Function EmployeeRateCurrency() As Currency
        If m_objEmployeeRateCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objEmployeeRateCurrency = objCurrencys.GetById(m_gudEmployeeRateCurrencyId.ToString)
        End If
        Return m_objEmployeeRateCurrency
    End Function

    Function BillingRateCurrency() As Currency
        If m_objBillingRateCurrency Is Nothing Then
            Dim objCurrencys As New Currencys
            m_objBillingRateCurrency = objCurrencys.GetById(m_gudBillingRateCurrencyId.ToString)
        End If
        Return m_objBillingRateCurrency
    End Function

    ''' <summary>
    ''' Utilities.GetStatus returns a list rather than one object; the first entry is assigned to
    ''' the Status cache, and an empty list leaves the cache Nothing so the next call queries again.
    ''' </summary>
    Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuss As New ArrayList
            objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatuss.Count > 0 Then
                m_objStatus = objStatuss(0)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' CreatedBy and ModifyBy use separate caches, so when both ids are equal the employee is
    ''' fetched twice.
    ''' </summary>
    Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        Return m_objCreatedBy
    End Function

    Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        Return m_objModifyBy
    End Function

    Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            ' Looked up by AccountId through Accounts.GetById on first use only.
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

#End Region

#Region "Table Foreign Key Collections..."

    ''' <summary>
    ''' Gives BaseRecord code a way to assign the primary key without knowing that this class calls
    ''' it TaskId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        TaskId = PKId
    End Sub

    ''' <summary>
    ''' Always returns a fresh Task; only with bClone True is it passed to Clone, otherwise it
    ''' carries nothing but the field defaults declared above.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewRecord As Task
        objNewRecord = New Task
        If bClone = True Then
            Clone(objNewRecord)
        End If
        Return objNewRecord
    End Function

    ''' <summary>
    ''' Returns the name of the collection class paired with this record, as a plain string.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "Tasks"
    End Function

#End Region

End Class
