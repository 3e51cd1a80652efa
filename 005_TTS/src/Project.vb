''' <summary>
''' Holds one project row as typed fields, with Guid ids that refer to related records such as
''' client, employees, approvals, billing types, status and account. The constructor names the table
''' and key column in inherited fields. Each relation accessor looks up its object by id on its
''' first call and keeps it in a private cache field, so later calls return the same instance
''' without another lookup. SetId, Copy and GetTableLevelClassName override base members, so code
''' that works with the base record type can set the key, make a copy and get the collection name of
''' a Project without knowing its fields.
''' </summary>
Public Class Project

    Inherits BaseRecord

#Region "Variables"
    ''' <summary>
    ''' Primary key of the record, matching the "ProjectId" column named in the constructor; SetId
    ''' writes it through the ProjectId property.
    ''' </summary>
    Private m_gudProjectId As Guid
    ''' <summary>
    ''' A plain Integer kept apart from the Guid key; nothing in this class reads, sets or derives
    ''' it.
    ''' </summary>
    Private m_intID As Integer = 0
    ''' <summary>
    ''' Each Guid field from here on is an id of another record; its accessor function turns it into
    ''' an object, and this class never checks that the id points to an existing row.
    ''' </summary>
    Private m_gudProjectTypeId As Guid
    Private m_gudClientId As Guid
    Private m_gudClientContactId As Guid
    Private m_gudClientDepartmentId As Guid
    Private m_strProjectCode As String = ""
    Private m_strProjectName As String = ""
    Private m_strProjectDescription As String = ""
    ''' <summary>
    ''' Date fields start at the fixed date in their initializers, not at the default value of the
    ''' Date type.
    ''' </summary>
    Private m_dtStartDate As Date = #1/1/1900#
    Private m_dtDueDate As Date = #1/1/1900#
    Private m_gudProjectStatusId As Guid
    Private m_gudTeamLeadId As Guid
    Private m_gudProjectManagerId As Guid
    Private m_gudTimesheetApprovalTypeId As Guid
    Private m_gudExpenseApprovalTypeId As Guid
    Private m_intDuration As Integer = 0
    Private m_bCompleted As Boolean = False
    Private m_dcDefaultBillingRate As Decimal = 0.0
    Private m_gudProjectBillingTypeId As Guid
    Private m_gudBillingRateTypeId As Guid
    ''' <summary>
    ''' Kept apart from m_gudProjectStatusId: Status() resolves this id through Utilities.GetStatus,
    ''' while ProjectStatus() resolves the other through the Statuss collection.
    ''' </summary>
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Cache fields for the accessor functions below; each stays Nothing until its accessor first
    ''' succeeds, and this class never clears one, so changing the matching id afterwards still
    ''' returns the old cached object.
    ''' </summary>
    Private m_objProjectType As ProjectType
    Private m_objClient As Client
    Private m_objClientContact As ClientContact
    Private m_objClientDepartment As ClientDepartment
    Private m_objProjectStatus As Status
    Private m_objTeamLead As Employee
    Private m_objProjectManager As Employee
    Private m_objTimesheetApprovalType As Approval
    Private m_objExpenseApprovalType As Approval
    Private m_objProjectBillingType As ProjectBillingType
    Private m_objBillingRateType As BillingRateType
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

    ' Fill in a table name
    Public Sub New()
        MyBase.New()
        ' Sets inherited fields naming this record's table and its key column; the key column
        ' matches the ProjectId property that SetId fills.
        m_strTableName = "tblProject"
        m_strPrimaryFieldName = "ProjectId"
    End Sub ' New

#Region "Properties"
    ''' <summary>
    ''' Setting this directly has the same effect as SetId, which only forwards to this property.
    ''' </summary>
    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Integer)
            m_intID = Value
        End Set
    End Property

    Public Property ProjectTypeId() As Guid
        Get
            Return m_gudProjectTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectTypeId = Value
        End Set
    End Property

    Public Property ClientId() As Guid
        Get
            Return m_gudClientId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientId = Value
        End Set
    End Property

    Public Property ClientContactId() As Guid
        Get
            Return m_gudClientContactId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientContactId = Value
        End Set
    End Property

    Public Property ClientDepartmentId() As Guid
        Get
            Return m_gudClientDepartmentId
        End Get
        Set(ByVal Value As Guid)
            m_gudClientDepartmentId = Value
        End Set
    End Property

    Public Property ProjectCode() As String
        Get
            Return m_strProjectCode
        End Get
        Set(ByVal Value As String)
            m_strProjectCode = Value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return m_strProjectName
        End Get
        Set(ByVal Value As String)
            m_strProjectName = Value
        End Set
    End Property

    Public Property ProjectDescription() As String
        Get
            Return m_strProjectDescription
        End Get
        Set(ByVal Value As String)
            m_strProjectDescription = Value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return m_dtStartDate
        End Get
        Set(ByVal Value As Date)
            m_dtStartDate = Value
        End Set
    End Property

    Public Property DueDate() As Date
        Get
            Return m_dtDueDate
        End Get
        Set(ByVal Value As Date)
            m_dtDueDate = Value
        End Set
    End Property

    Public Property ProjectStatusId() As Guid
        Get
            Return m_gudProjectStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectStatusId = Value
        End Set
    End Property

    Public Property TeamLeadId() As Guid
        Get
            Return m_gudTeamLeadId
        End Get
        Set(ByVal Value As Guid)
            m_gudTeamLeadId = Value
        End Set
    End Property

    Public Property ProjectManagerId() As Guid
        Get
            Return m_gudProjectManagerId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectManagerId = Value
        End Set
    End Property

    Public Property TimesheetApprovalTypeId() As Guid
        Get
            Return m_gudTimesheetApprovalTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudTimesheetApprovalTypeId = Value
        End Set
    End Property

    Public Property ExpenseApprovalTypeId() As Guid
        Get
            Return m_gudExpenseApprovalTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudExpenseApprovalTypeId = Value
        End Set
    End Property

    Public Property Duration() As Integer
        Get
            Return m_intDuration
        End Get
        Set(ByVal Value As Integer)
            m_intDuration = Value
        End Set
    End Property

    Public Property Completed() As Boolean
        Get
            Return m_bCompleted
        End Get
        Set(ByVal Value As Boolean)
            m_bCompleted = Value
        End Set
    End Property

    Public Property DefaultBillingRate() As Decimal
        Get
            Return m_dcDefaultBillingRate
        End Get
        Set(ByVal Value As Decimal)
            m_dcDefaultBillingRate = Value
        End Set
    End Property

    Public Property ProjectBillingTypeId() As Guid
        Get
            Return m_gudProjectBillingTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectBillingTypeId = Value
        End Set
    End Property

    Public Property BillingRateTypeId() As Guid
        Get
            Return m_gudBillingRateTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudBillingRateTypeId = Value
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

    Public Property StatusChangeDate() As Date
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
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

    Public Property ModificationDate() As Date
        Get
            Return m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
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

    ''' <summary>
    ''' Lazy lookup: the first call creates a ProjectTypes collection and fetches by the string form
    ''' of the id, and the result goes into m_objProjectType so later calls skip the lookup. If the
    ''' fetch yields Nothing, the cache test stays true and the next call queries again.
    ''' </summary>
    Public Function ProjectType() As ProjectType
        If m_objProjectType Is Nothing Then
            Dim objProjectTypes As New ProjectTypes
            m_objProjectType = objProjectTypes.GetById(m_gudProjectTypeId.ToString)
        End If
        ProjectType = m_objProjectType
    End Function

    ''' <summary>
    ''' Same lazy pattern keyed on ClientId; the client is fetched once per Project instance and
    ''' then reused.
    ''' </summary>
    Public Function Client() As Client
        If m_objClient Is Nothing Then
            Dim objClients As New Clients
            m_objClient = objClients.GetById(m_gudClientId.ToString)
        End If
        Client = m_objClient
    End Function

    ''' <summary>
    ''' The contact is resolved on its own through ClientContacts by ClientContactId; nothing here
    ''' checks that it belongs to the client from Client().
    ''' </summary>
    Public Function ClientContact() As ClientContact
        If m_objClientContact Is Nothing Then
            Dim objClientContacts As New ClientContacts
            m_objClientContact = objClientContacts.GetById(m_gudClientContactId.ToString)
        End If
        ClientContact = m_objClientContact
    End Function

    Public Function ClientDepartment() As ClientDepartment
        If m_objClientDepartment Is Nothing Then
            Dim objClientDepartments As New ClientDepartments
            m_objClientDepartment = objClientDepartments.GetById(m_gudClientDepartmentId.ToString)
        End If
        ClientDepartment = m_objClientDepartment
    End Function

    ''' <summary>
    ''' Uses the Statuss collection with ProjectStatusId, unlike Status(), which queries
    ''' Utilities.GetStatus with StatusId, so the two can return different records.
    ''' </summary>
    Public Function ProjectStatus() As Status
        If m_objProjectStatus Is Nothing Then
            Dim objStatuss As New Statuss
            m_objProjectStatus = objStatuss.GetById(m_gudProjectStatusId.ToString)
        End If
        ProjectStatus = m_objProjectStatus
    End Function

    ''' <summary>
    ''' TeamLead, ProjectManager, CreatedBy and ModifyBy each keep their own cached Employee, so two
    ''' roles with the same id still cause two lookups and hold two separate references.
    ''' </summary>
    Public Function TeamLead() As Employee
        If m_objTeamLead Is Nothing Then
            Dim objEmployees As New Employees
            m_objTeamLead = objEmployees.GetById(m_gudTeamLeadId.ToString)
        End If
        TeamLead = m_objTeamLead
    End Function

    Public Function ProjectManager() As Employee
        If m_objProjectManager Is Nothing Then
            Dim objEmployees As New Employees
            m_objProjectManager = objEmployees.GetById(m_gudProjectManagerId.ToString)
        End If
        ProjectManager = m_objProjectManager
    End Function

    ''' <summary>
    ''' TimesheetApprovalType and ExpenseApprovalType both go through Approvals, but each uses and
    ''' caches its own id.
    ''' </summary>
    Public Function TimesheetApprovalType() As Approval
        If m_objTimesheetApprovalType Is Nothing Then
            Dim objApprovals As New Approvals
            m_objTimesheetApprovalType = objApprovals.GetById(m_gudTimesheetApprovalTypeId.ToString)
        End If
        TimesheetApprovalType = m_objTimesheetApprovalType
    End Function

    Public Function ExpenseApprovalType() As Approval
        If m_objExpenseApprovalType Is Nothing Then
            Dim objApprovals As New Approvals
            m_objExpenseApprovalType = objApprovals.GetById(m_gudExpenseApprovalTypeId.ToString)
        End If
        ExpenseApprovalType = m_objExpenseApprovalType
    End Function

    ''' <summary>
    ''' Billing type and billing rate type are resolved through different collections and are not
    ''' tied to DefaultBillingRate by any code here.
    ''' </summary>
    Public Function ProjectBillingType() As ProjectBillingType
        If m_objProjectBillingType Is Nothing Then
            Dim objProjectBillingTypes As New ProjectBillingTypes
            m_objProjectBillingType = objProjectBillingTypes.GetById(m_gudProjectBillingTypeId.ToString)
        End If
        ProjectBillingType = m_objProjectBillingType
    End Function

    Public Function BillingRateType() As BillingRateType
        If m_objBillingRateType Is Nothing Then
            Dim objBillingRateTypes As New BillingRateTypes
            m_objBillingRateType = objBillingRateTypes.GetById(m_gudBillingRateTypeId.ToString)
        End If
        BillingRateType = m_objBillingRateType
    End Function

    ''' <summary>
    ''' Gets a list instead of a single record and keeps only its first element. For example, a
    ''' query that returns two rows caches the first one, and a query that returns none leaves the
    ''' result Nothing and is run again on the next call.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim tmpArray As New ArrayList
            tmpArray = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            ' Without this guard, tmpArray(0) on an empty ArrayList would throw
            ' ArgumentOutOfRangeException.
            If tmpArray.Count > 0 Then
                ' The ArrayList element is an Object assigned to a Status field, so this line
                ' depends on the element really being a Status, or the conversion fails at run
                ' time.
                m_objStatus = tmpArray(0)
            End If
        End If
        Status = m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
        End If
        CreatedBy = m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
        End If
        ModifyBy = m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Account = m_objAccount
    End Function

    ''' <summary>
    ''' Lets inherited code assign the primary key through the base type without knowing the field
    ''' name here.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ProjectId = PKId
    End Sub

    ''' <summary>
    ''' With bClone False the result is a blank Project carrying only its constructor defaults; with
    ''' True the inherited Clone fills it from this record first. The result is returned as Object,
    ''' so callers must cast it back to Project.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewRecord As New Project
        If bClone Then Clone(objNewRecord)
        Return objNewRecord
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        'Return the Plural version of the single 'TableLevel' class name that describes this class
        Return "Projects"
    End Function

End Class ' Project
