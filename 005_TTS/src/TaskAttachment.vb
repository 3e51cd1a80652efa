' Holds one row of tblTaskAttachment, a stored file tied to a task by TaskId, kept as file name,
' content type, size and raw bytes along with comments and audit fields. Each column is a private
' field behind a plain get/set property, and the constructor gives BaseRecord the table and key
' column names. The task, status, creator, modifier and account are fetched on first request from
' their collection classes by stored Guid and then cached, so later id changes do not reload them.
' SetId, Copy and GetTableLevelClassName are the overrides BaseRecord relies on for key
' assignment, new instances and the collection class name.
#Region "Imports"

Option Strict Off
Imports System.Data.SqlClient

#End Region

''' <summary>
''' Database table TaskAttachments contains list of all TaskAttachments
''' </summary>

Public Class TaskAttachment
    Inherits BaseRecord

#Region "Member Variables..."

    Private m_gudTaskAttachmentId As System.Guid
    Private m_intID As Integer = 0
    Private m_gudTaskId As System.Guid
    Private m_strFileName As String = ""
    Private m_strContentType As String = ""
    ''' <summary>
    ''' Size is a separate Int64 field; nothing here derives it from Data, so the two can differ
    ''' unless callers set both.
    ''' </summary>
    Private m_n64Size As Int64 = 0
    ''' <summary>
    ''' Has no initialiser, so Data is Nothing until assigned; code reading Data.Length must handle
    ''' that.
    ''' </summary>
    Private m_Data As [Byte]()
    Private m_strComments As String = ""
    Private m_gudStatusId As System.Guid
    Private m_dtStatusChangeDate As Date = New Date(1900, 1, 1)
    Private m_dtCreationDate As Date = New Date(1900, 1, 1)
    Private m_gudCreatedById As System.Guid
    Private m_dtModificationDate As Date = New Date(1900, 1, 1)
    Private m_gudModifyById As System.Guid
    Private m_gudAccountId As System.Guid

    ''' <summary>
    ''' Caches for the lookup functions below, empty until first use.
    ''' </summary>
    Private m_objTask As Task
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account
#End Region

    Public Sub New()

        ' Only the table and key names are set; the byte data and other columns keep their
        ' defaults.
        MyBase.m_strTableName = "tblTaskAttachment"
        MyBase.m_strPrimaryFieldName = "TaskAttachmentId"

    End Sub

#Region "Table Field Properties..."

    ' TaskAttachmentId uniqueidentifier

    Public Property TaskAttachmentId() As System.Guid
        Get
            Return m_gudTaskAttachmentId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudTaskAttachmentId = Value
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

    ' TaskId uniqueidentifier

    Public Property TaskId() As System.Guid
        Get
            Return m_gudTaskId
        End Get
        Set(ByVal Value As System.Guid)
            m_gudTaskId = Value
        End Set
    End Property

    ' FileName nvarchar

    Public Property FileName() As String
        Get
            Return m_strFileName
        End Get
        Set(ByVal Value As String)
            m_strFileName = Value
        End Set
    End Property

    ' ContentType nvarchar

    Public Property ContentType() As String
        Get
            Return m_strContentType
        End Get
        Set(ByVal Value As String)
            m_strContentType = Value
        End Set
    End Property

    ' Size int64

    Public Property Size() As Int64
        Get
            Return m_n64Size
        End Get
        Set(ByVal Value As Int64)
            ' Any Int64 is accepted here, including negative values.
            m_n64Size = Value
        End Set
    End Property

    ' Data varbinary

    Public Property Data() As Byte()
        Get
            ' Returns the stored array itself, not a copy, so changing its bytes changes this
            ' record's data.
            Return m_Data
        End Get
        Set(ByVal Value As Byte())
            m_Data = Value
        End Set
    End Property

    ' Comments nvarchar

    Public Property Comments() As String
        Get
            Return m_strComments
        End Get
        Set(ByVal Value As String)
            m_strComments = Value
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

    Function Task() As Task
        If m_objTask Is Nothing Then
            Dim objTasks As New Tasks
            ' Loads the owning Task by TaskId through Tasks.GetById; that Task keeps its own
            ' separate caches.
            m_objTask = objTasks.GetById(m_gudTaskId.ToString)
        End If
        Return m_objTask
    End Function

    Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim objStatuss As New ArrayList
            ' GetStatus yields a list; only its first entry is kept, and an empty list leaves the
            ' cache Nothing so the next call queries again.
            objStatuss = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If objStatuss.Count > 0 Then
                m_objStatus = objStatuss(0)
            End If
        End If
        Return m_objStatus
    End Function

    ''' <summary>
    ''' Creator and modifier are cached separately even when their ids match.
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
            m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
        End If
        Return m_objAccount
    End Function

#End Region

#Region "Table Foreign Key Collections..."

    ''' <summary>
    ''' Lets BaseRecord set the key without knowing it is called TaskAttachmentId.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        TaskAttachmentId = PKId
    End Sub

    ''' <summary>
    ''' Always a fresh TaskAttachment; only when bClone is True is it handed to Clone, otherwise it
    ''' holds only field defaults and no data bytes.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objNewRecord As TaskAttachment
        objNewRecord = New TaskAttachment
        If bClone = True Then
            Clone(objNewRecord)
        End If
        Return objNewRecord
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        ' Name of the paired collection class, returned as a plain string.
        Return "TaskAttachments"
    End Function

#End Region

End Class
