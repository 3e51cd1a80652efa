''' <summary>
''' Holds one file attached to a project: its name, content type, declared size and raw bytes,
''' together with the Guid of the owning project and the status, audit and account ids found on
''' Project as well. The constructor names the table and key column in inherited fields. Accessor
''' functions turn the Guid links into objects on their first call and cache them, and the overrides
''' give base-level code the key, copying and plural collection name.
''' </summary>
Public Class ProjectAttachment

    Inherits BaseRecord

#Region "Variables"
    Private m_gudProjectAttachmentId As Guid
    ''' <summary>
    ''' The owning project; Project() resolves it through the Projects collection, and nothing here
    ''' checks that the project exists.
    ''' </summary>
    Private m_gudProjectId As Guid
    Private m_strFileName As String = ""
    Private m_strContentType As String = ""
    ''' <summary>
    ''' Stored apart from Data: nothing in this class keeps it equal to Data.Length, so code that
    ''' sets one must set the other to keep them consistent.
    ''' </summary>
    Private m_n64Size As Long = 0
    ''' <summary>
    ''' Has no initializer, so Data is Nothing until assigned. The property passes the array
    ''' reference in and out as it is, so a change made through either reference shows in both.
    ''' </summary>
    Private m_Data As Byte()
    Private m_intID As Integer = 0
    Private m_strComments As String = ""
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    Private m_objProject As Project
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

    ' Fill in a table name
    Public Sub New()
        MyBase.New()
        m_strTableName = "tblProjectAttachment"
        m_strPrimaryFieldName = "ProjectAttachmentId"
    End Sub ' New

#Region "Properties"
    Public Property ProjectAttachmentId() As Guid
        Get
            Return m_gudProjectAttachmentId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectAttachmentId = Value
        End Set
    End Property

    Public Property ProjectId() As Guid
        Get
            Return m_gudProjectId
        End Get
        Set(ByVal Value As Guid)
            m_gudProjectId = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return m_strFileName
        End Get
        Set(ByVal Value As String)
            m_strFileName = Value
        End Set
    End Property

    Public Property ContentType() As String
        Get
            Return m_strContentType
        End Get
        Set(ByVal Value As String)
            m_strContentType = Value
        End Set
    End Property

    Public Property Size() As Long
        Get
            Return m_n64Size
        End Get
        Set(ByVal Value As Long)
            m_n64Size = Value
        End Set
    End Property

    Public Property Data() As Byte()
        Get
            Return m_Data
        End Get
        Set(ByVal Value As Byte())
            m_Data = Value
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

    Public Property Comments() As String
        Get
            Return m_strComments
        End Get
        Set(ByVal Value As String)
            m_strComments = Value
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
    ''' Fetches the parent through Projects.GetById once and caches it, and the Project returned
    ''' then resolves its own links lazily. If ProjectId changes after the first call, this still
    ''' returns the earlier project.
    ''' </summary>
    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim objProjects As New Projects
            m_objProject = objProjects.GetById(m_gudProjectId.ToString)
        End If
        Project = m_objProject
    End Function

    ''' <summary>
    ''' Same first-element rule as Project.Status(): an empty result returns Nothing and queries
    ''' again on the next call, and a non-Status element fails at run time.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim tmpArray As New ArrayList
            tmpArray = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If tmpArray.Count > 0 Then
                m_objStatus = tmpArray(0)
            End If
        End If
        Status = m_objStatus
    End Function

    ''' <summary>
    ''' CreatedBy and ModifyBy cache separate Employee instances even when both ids are the same.
    ''' </summary>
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
    ''' Override used by inherited code to set the key; it writes through the ProjectAttachmentId
    ''' property.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        ProjectAttachmentId = PKId
    End Sub

    ''' <summary>
    ''' bClone False gives a blank attachment with Data Nothing and constructor defaults; True lets
    ''' the inherited Clone fill it first. The result comes back as Object and needs a cast.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewRecord As New ProjectAttachment
        If bClone Then Clone(objNewRecord)
        Return objNewRecord
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        'Return the Plural version of the single 'TableLevel' class name that describes this class
        Return "ProjectAttachments"
    End Function

End Class ' ProjectAttachment
