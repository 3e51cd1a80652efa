' Models one attachment row of tblAccountExpenseDetailAttachment as plain properties: the file's
' name, content type, size and raw bytes, plus comments, status and creation and modification
' audit values. The expense detail, status, creating and modifying employees and account are each
' fetched on first request, through a collection class's GetById or through Utilities.GetStatus,
' and then cached in private fields. The constructor sets the table and key names on the base
' record. SetId, Copy and GetTableLevelClassName are overrides that base record code can call
' without knowing this type.
Imports TTS
Namespace Global.TTS
Public Class AccountExpenseDetailAttachment
    Inherits BaseRecord

    Private m_gudAccountExpenseDetailAttachmentId As Guid
    Private m_gudAccountExpenseDetailId As Guid
    Private m_strFileName As String = ""
    Private m_strContentType As String = ""
    Private m_n64Size As Int64 = 0
    ''' <summary>
    ''' Holds the entire file in memory and is Nothing until assigned.
    ''' </summary>
    Private m_Data As Byte()
    Private m_intID As Int32 = 0
    Private m_strComments As String = ""
    Private m_gudStatusId As Guid
    ''' <summary>
    ''' Unset dates read as 1 January 1900 rather than DateTime.MinValue until a value is assigned.
    ''' </summary>
    Private m_dtStatusChangeDate As DateTime = #1/1/1900#
    Private m_dtCreationDate As DateTime = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As DateTime = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid

    ''' <summary>
    ''' Caches for the lookup functions below. Each stays Nothing until its function first runs.
    ''' </summary>
    Private m_objAccountExpenseDetail As AccountExpenseDetail
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        ' These inherited base record fields name the table and the primary key column for this
        ' type.
        m_strTableName = "tblAccountExpenseDetailAttachment"
        m_strPrimaryFieldName = "AccountExpenseDetailAttachmentId"
    End Sub

    Public Property AccountExpenseDetailAttachmentId As Guid
        Get
            Return m_gudAccountExpenseDetailAttachmentId
        End Get
        Set(value As Guid)
            m_gudAccountExpenseDetailAttachmentId = value
        End Set
    End Property

    Public Property AccountExpenseDetailId As Guid
        Get
            Return m_gudAccountExpenseDetailId
        End Get
        Set(value As Guid)
            m_gudAccountExpenseDetailId = value
        End Set
    End Property

    Public Property FileName As String
        Get
            Return m_strFileName
        End Get
        Set(value As String)
            m_strFileName = value
        End Set
    End Property

    Public Property ContentType As String
        Get
            Return m_strContentType
        End Get
        Set(value As String)
            m_strContentType = value
        End Set
    End Property

    ''' <summary>
    ''' Size is stored on its own, and nothing in this class derives it from the length of Data.
    ''' </summary>
    Public Property Size As Int64
        Get
            Return m_n64Size
        End Get
        Set(value As Int64)
            m_n64Size = value
        End Set
    End Property

    Public Property Data As Byte()
        Get
            Return m_Data
        End Get
        Set(value As Byte())
            m_Data = value
        End Set
    End Property

    Public Property ID As Int32
        Get
            Return m_intID
        End Get
        Set(value As Int32)
            m_intID = value
        End Set
    End Property

    Public Property Comments As String
        Get
            Return m_strComments
        End Get
        Set(value As String)
            m_strComments = value
        End Set
    End Property

    Public Property StatusId As Guid
        Get
            Return m_gudStatusId
        End Get
        Set(value As Guid)
            m_gudStatusId = value
        End Set
    End Property

    Public Property StatusChangeDate As DateTime
        Get
            Return m_dtStatusChangeDate
        End Get
        Set(value As DateTime)
            m_dtStatusChangeDate = value
        End Set
    End Property

    Public Property CreationDate As DateTime
        Get
            Return m_dtCreationDate
        End Get
        Set(value As DateTime)
            m_dtCreationDate = value
        End Set
    End Property

    Public Property CreatedById As Guid
        Get
            Return m_gudCreatedById
        End Get
        Set(value As Guid)
            m_gudCreatedById = value
        End Set
    End Property

    Public Property ModificationDate As DateTime
        Get
            Return m_dtModificationDate
        End Get
        Set(value As DateTime)
            m_dtModificationDate = value
        End Set
    End Property

    Public Property ModifyById As Guid
        Get
            Return m_gudModifyById
        End Get
        Set(value As Guid)
            m_gudModifyById = value
        End Set
    End Property

    Public Property AccountId As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(value As Guid)
            m_gudAccountId = value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the parent detail by id once and returns the cached object on later calls. Setting
    ''' AccountExpenseDetailId afterwards does not refresh it. CreatedBy, ModifyBy and Account
    ''' follow the same pattern with their own id fields.
    ''' </summary>
    Public Function AccountExpenseDetail() As AccountExpenseDetail
        If m_objAccountExpenseDetail Is Nothing Then
            Dim objAccountExpenseDetails As New AccountExpenseDetails
            m_objAccountExpenseDetail = CType(objAccountExpenseDetails.GetById(m_gudAccountExpenseDetailId.ToString()), AccountExpenseDetail)
        End If

        Return m_objAccountExpenseDetail
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arl As New ArrayList
            ' Only the first entry of the returned list is used. If the list is empty, the cache
            ' stays Nothing, so the next call queries again instead of reusing a result.
            arl = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arl.Count > 0 Then
                m_objStatus = CType(arl(0), Status)
            End If
        End If

        Return m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objCreatedBy = CType(objEmployees.GetById(m_gudCreatedById.ToString()), Employee)
        End If

        Return m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objModifyBy = CType(objEmployees.GetById(m_gudModifyById.ToString()), Employee)
        End If

        Return m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString()), Account)
        End If

        Return m_objAccount
    End Function

    ''' <summary>
    ''' Lets base record code assign a new primary key without knowing this type's key property
    ''' name.
    ''' </summary>
    Public Overrides Sub SetId(PKId As Guid)
        Me.AccountExpenseDetailAttachmentId = PKId
    End Sub

    ''' <summary>
    ''' When bClone is False, the result is a blank attachment carrying only constructor defaults.
    ''' When bClone is True, the new instance is passed to the Clone method inherited from
    ''' BaseRecord before it is returned.
    ''' </summary>
    Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
        Dim objNew As New AccountExpenseDetailAttachment

        If bClone = True Then
            Me.Clone(objNew)
        End If

        Copy = objNew
    End Function

    ''' <summary>
    ''' Gives base code the name of this record's collection class, in the same plural form as the
    ''' Accounts and Employees classes used above.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "AccountExpenseDetailAttachments"
    End Function
End Class
End Namespace
