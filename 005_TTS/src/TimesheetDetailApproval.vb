''' <summary>
''' Holds one approval or rejection record for a timesheet detail line, mapped to the
''' tblTimesheetDetailApproval table through BaseRecord, with TimesheetDetailApprovalId as its key.
''' Scalar properties store raw ids, dates, comments and a sequence number. Each related-object
''' function turns one of those ids into a full object on first call and caches it in a private
''' field. The stored id and the cached object are kept separately, so a cached object reflects the
''' id at the moment it was first loaded. SetId, Copy and GetTableLevelClassName are the overrides
''' through which BaseRecord and its callers identify, duplicate and locate this record type.
''' </summary>
Public Class TimesheetDetailApproval
    Inherits BaseRecord

    Private m_gudRejectedById As Guid
    Private m_gudTimesheetDetailApprovalId As Guid
    Private m_gudTimesheetDetailId As Guid
    Private m_gudApprovedById As Guid
    ''' <summary>
    ''' All five date fields start at this same fixed tick value rather than at DateTime's default,
    ''' so any check for an unset date must compare against this value.
    ''' </summary>
    Private m_dtApprovedOn As DateTime = New DateTime(599266080000000000)
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Starts as an empty string, so reading Comments on a new record never yields Nothing unless a
    ''' caller assigns Nothing.
    ''' </summary>
    Private m_strComments As String = ""
    Private m_gudProjectId As Guid
    Private m_gudAccountId As Guid
    Private m_gudTimesheetId As Guid
    ''' <summary>
    ''' Byte limits the order to 0 through 255; assigning a larger number raises an overflow in the
    ''' caller's conversion.
    ''' </summary>
    Private m_bySequenceOrder As Byte = 0
    Private m_gudApprovalDetailId As Guid
    Private m_dtRejectionOn As DateTime = New DateTime(599266080000000000)
    Private m_gudTimesheetStatusId As Guid
    Private m_dtStatusChangeDate As DateTime = New DateTime(599266080000000000)
    Private m_dtCreationDate As DateTime = New DateTime(599266080000000000)
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = New DateTime(599266080000000000)
    Private m_gudModifyById As Guid
    ''' <summary>
    ''' The base constructor runs first, and then the table and key-field names are set on the
    ''' inherited fields that BaseRecord uses to reach this record's row.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        m_strTableName = "tblTimesheetDetailApproval"
        m_strPrimaryFieldName = "TimesheetDetailApprovalId"

    End Sub
    Public Property TimesheetDetailApprovalId() As Guid
        Get
            TimesheetDetailApprovalId = m_gudTimesheetDetailApprovalId
        End Get
        Set(ByVal Value As Guid)

            m_gudTimesheetDetailApprovalId = Value
        End Set
    End Property
    Public Property RejectedById() As Guid
        Get
            RejectedById = m_gudRejectedById
        End Get
        Set(ByVal Value As Guid)

            m_gudRejectedById = Value
        End Set
    End Property
    Public Property TimesheetDetailId() As Guid
        Get
            TimesheetDetailId = m_gudTimesheetDetailId
        End Get
        Set(ByVal Value As Guid)

            m_gudTimesheetDetailId = Value
        End Set
    End Property
    Public Property ApprovedById() As Guid
        Get
            ApprovedById = m_gudApprovedById
        End Get
        Set(ByVal Value As Guid)

            m_gudApprovedById = Value
        End Set
    End Property
    Public Property ApprovedOn() As DateTime
        Get
            ApprovedOn = m_dtApprovedOn
        End Get
        Set(ByVal Value As DateTime)

            m_dtApprovedOn = Value
        End Set
    End Property
    Public Property RejectionOn() As DateTime
        Get
            RejectionOn = m_dtRejectionOn
        End Get
        Set(ByVal Value As DateTime)

            m_dtRejectionOn = Value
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
    Public Property Comments() As String
        Get
            Comments = m_strComments
        End Get
        Set(ByVal Value As String)

            m_strComments = Value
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
    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)

            m_gudAccountId = Value
        End Set
    End Property
    Public Property TimesheetId() As Guid
        Get
            TimesheetId = m_gudTimesheetId
        End Get
        Set(ByVal Value As Guid)

            m_gudTimesheetId = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as-is with no range check beyond what the Byte type enforces.
    ''' </summary>
    Public Property SequenceOrder() As Byte
        Get
            SequenceOrder = m_bySequenceOrder
        End Get
        Set(ByVal Value As Byte)

            m_bySequenceOrder = Value
        End Set
    End Property
    Public Property ApprovalDetailId() As Guid
        Get
            ApprovalDetailId = m_gudApprovalDetailId
        End Get
        Set(ByVal Value As Guid)

            m_gudApprovalDetailId = Value
        End Set
    End Property
    Public Property TimesheetStatusId() As Guid
        Get
            TimesheetStatusId = m_gudTimesheetStatusId
        End Get
        Set(ByVal Value As Guid)

            m_gudTimesheetStatusId = Value
        End Set
    End Property
    Public Property StatusChangeDate() As DateTime
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(ByVal Value As DateTime)

            m_dtStatusChangeDate = Value
        End Set
    End Property
    Public Property CreationDate() As DateTime
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(ByVal Value As DateTime)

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
    Public Property ModificationDate() As DateTime
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set(ByVal Value As DateTime)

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
    Private m_objTimesheetDetail As TimesheetDetail
    ''' <summary>
    ''' Loads the parent detail line by id on the first call and returns the cached object
    ''' afterwards; changing TimesheetDetailId after that first call does not reload it.
    ''' </summary>
    Public Function TimesheetDetail() As TimesheetDetail
        Dim objTimesheetDetails As TimesheetDetails
        ' A lookup that returned Nothing leaves the cache empty, so the next call runs GetById
        ' again.
        If m_objTimesheetDetail Is Nothing Then
            objTimesheetDetails = New TimesheetDetails
            m_objTimesheetDetail = objTimesheetDetails.GetById(m_gudTimesheetDetailId.ToString())
        End If
        TimesheetDetail = m_objTimesheetDetail
    End Function
    Private m_objApprovedBy As Employee
    ''' <summary>
    ''' ApprovedBy, RejectedBy, CreatedBy and ModifyBy each build their own Employees collection and
    ''' keep separate caches, so the same person can be fetched once for each role.
    ''' </summary>
    Public Function ApprovedBy() As Employee
        Dim objEmployees As Employees
        If m_objApprovedBy Is Nothing Then
            objEmployees = New Employees
            m_objApprovedBy = objEmployees.GetById(m_gudApprovedById.ToString())
        End If
        ApprovedBy = m_objApprovedBy
    End Function
    Private m_objStatus As Status
    ''' <summary>
    ''' Unlike the other lookups, this goes through Utilities.GetStatus, which returns a list, and
    ''' keeps only the first entry.
    ''' </summary>
    Public Function Status() As Status
        Dim aryResults As New ArrayList
        ' The ArrayList created above is replaced here, so it only matters when the cache is
        ' already filled and this block is skipped.
        If m_objStatus Is Nothing Then
            aryResults = Utilities.GetStatus(m_gudStatusId.ToString(), True, False, "")
            ' If the list is empty, m_objStatus stays Nothing and the function returns Nothing; a
            ' later call tries the query again.
            If aryResults.Count > 0 Then
                m_objStatus = aryResults(0)
            End If
        End If
        Status = m_objStatus
    End Function
    Private m_objProject As Project
    Public Function Project() As Project
        Dim objProjects As Projects
        If m_objProject Is Nothing Then
            objProjects = New Projects
            m_objProject = objProjects.GetById(m_gudProjectId.ToString())
        End If
        Project = m_objProject
    End Function
    Private m_objAccount As Account
    Public Function Account() As Account
        Dim objAccounts As Accounts
        If m_objAccount Is Nothing Then
            objAccounts = New Accounts
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString())
        End If
        Account = m_objAccount
    End Function
    Private m_objTimesheet As Timesheet
    ''' <summary>
    ''' Same lazy pattern: the Timesheet is fetched by m_gudTimesheetId once and reused until the
    ''' object is discarded.
    ''' </summary>
    Public Function Timesheet() As Timesheet
        Dim objTimesheets As Timesheets
        If m_objTimesheet Is Nothing Then
            objTimesheets = New Timesheets
            m_objTimesheet = objTimesheets.GetById(m_gudTimesheetId.ToString())
        End If
        Timesheet = m_objTimesheet
    End Function
    Private m_objApprovalDetail As ApprovalDetial
    ''' <summary>
    ''' Works with the ApprovalDetial and ApprovalDetials types named here, caching the result in
    ''' m_objApprovalDetail.
    ''' </summary>
    Public Function ApprovalDetail() As ApprovalDetial
        Dim objApprovalDetials As ApprovalDetials
        If m_objApprovalDetail Is Nothing Then
            objApprovalDetials = New ApprovalDetials
            m_objApprovalDetail = objApprovalDetials.GetById(m_gudApprovalDetailId.ToString())
        End If
        ApprovalDetail = m_objApprovalDetail
    End Function
    Private m_objRejectedBy As Employee
    Public Function RejectedBy() As Employee
        Dim objEmployees As Employees
        If m_objRejectedBy Is Nothing Then
            objEmployees = New Employees
            m_objRejectedBy = objEmployees.GetById(m_gudRejectedById.ToString())
        End If
        RejectedBy = m_objRejectedBy
    End Function
    Private m_objTimesheetStatus As Status
    ''' <summary>
    ''' Returns the same Status type as Status(), but loads it through a Statuss collection keyed by
    ''' TimesheetStatusId, with its own cache independent of m_objStatus.
    ''' </summary>
    Public Function TimesheetStatus() As Status
        Dim objStatuss As Statuss
        If m_objTimesheetStatus Is Nothing Then
            objStatuss = New Statuss
            m_objTimesheetStatus = objStatuss.GetById(m_gudTimesheetStatusId.ToString())
        End If
        TimesheetStatus = m_objTimesheetStatus
    End Function
    Private m_objCreatedBy As Employee
    Public Function CreatedBy() As Employee
        Dim objEmployees As Employees
        If m_objCreatedBy Is Nothing Then
            objEmployees = New Employees
            m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString())
        End If
        CreatedBy = m_objCreatedBy
    End Function
    Private m_objModifyBy As Employee
    Public Function ModifyBy() As Employee
        Dim objEmployees As Employees
        If m_objModifyBy Is Nothing Then
            objEmployees = New Employees
            m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString())
        End If
        ModifyBy = m_objModifyBy
    End Function
    ''' <summary>
    ''' Routes the generic primary-key value from the base class into TimesheetDetailApprovalId, the
    ''' field named in m_strPrimaryFieldName.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)

        TimesheetDetailApprovalId = PKId
    End Sub
    ''' <summary>
    ''' Always builds a fresh instance holding constructor defaults; it is passed to the base Clone
    ''' only when bClone is True.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNew As New TimesheetDetailApproval

        ' With bClone False, the returned object has no ids or values from this record, only the
        ' constructor's table and key names.
        If bClone = True Then Clone(objNew)

        Copy = objNew
    End Function
    ''' <summary>
    ''' Returns the name of the collection class as a string, for callers that need to find the
    ''' matching collection type for this record.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        GetTableLevelClassName = "TimesheetDetailApprovals"
    End Function
End Class
