' Holds one row of tblAccountExpenseDetailApproval: a record that points at an
' AccountExpenseDetail and stores an approver, an approval date, a status, comments and a sequence
' position. Foreign-key Guids are plain properties, and lazy lookup functions load the related
' objects once and cache them in private fields. The constructor names the table and key column
' for the inherited BaseRecord. The overrides at the end let shared code set the key, copy the
' record and find the AccountExpenseDetailApprovals collection class.
Option Strict On
Option Explicit On

Public Class AccountExpenseDetailApproval
	Inherits TTS.BaseRecord

#Region "Variables"
    Private m_gudAccountExpenseDetailApprovalId As Guid
    Private m_gudAccountExpenseDetailId As Guid
    Private m_gudApprovedById As Guid
    ''' <summary>
    ''' ApprovedOn starts at 1/1/1900 and Comments empty, so a new record has defined values before
    ''' anything is assigned.
    ''' </summary>
    Private m_dtApprovedOn As DateTime = #1/1/1900#
    Private m_gudStatusId As Guid
    Private m_strComments As String = ""
    Private m_gudProjectId As Guid
    Private m_gudAccountId As Guid
    Private m_gudAccountExpenseId As Guid
    ''' <summary>
    ''' A Byte, so the position ranges from 0 to 255; a value such as 256 cannot be stored because
    ''' converting it to Byte overflows.
    ''' </summary>
    Private m_bySequenceOrder As Byte = 0
    Private m_gudApprovalDetailId As Guid
    ''' <summary>
    ''' Caches for the lookup functions; each is filled on first use and is not reset when the
    ''' matching Id property changes.
    ''' </summary>
    Private m_objAccountExpenseDetail As AccountExpenseDetail
    Private m_objApprovedBy As Employee
    Private m_objStatus As Status
    Private m_objProject As Project
    Private m_objAccount As Account
    Private m_objAccountExpense As AccountExpense
    Private m_objApprovalDetail As ApprovalDetial
#End Region

    ''' <summary>
    ''' Fills the inherited table and key-column names used by BaseRecord; Copy's fresh record gets
    ''' them the same way.
    ''' </summary>
    Sub New()
        m_strTableName = "tblAccountExpenseDetailApproval"
        m_strPrimaryFieldName = "AccountExpenseDetailApprovalId"
    End Sub

#Region "Properties"
    Public Property AccountExpenseDetailApprovalId() As Guid
        Get
            Return m_gudAccountExpenseDetailApprovalId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountExpenseDetailApprovalId = Value
        End Set
    End Property

    Public Property AccountExpenseDetailId() As Guid
        Get
            Return m_gudAccountExpenseDetailId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountExpenseDetailId = Value
        End Set
    End Property

    Public Property ApprovedById() As Guid
        Get
            Return m_gudApprovedById
        End Get
        Set(ByVal Value As Guid)
            m_gudApprovedById = Value
        End Set
    End Property

    Public Property ApprovedOn() As DateTime
        Get
            Return m_dtApprovedOn
        End Get
        Set(ByVal Value As DateTime)
            m_dtApprovedOn = Value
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

    Public Property Comments() As String
        Get
            Return m_strComments
        End Get
        Set(ByVal Value As String)
            m_strComments = Value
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

    Public Property AccountId() As Guid
        Get
            Return m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    Public Property AccountExpenseId() As Guid
        Get
            Return m_gudAccountExpenseId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountExpenseId = Value
        End Set
    End Property

    Public Property SequenceOrder() As Byte
        Get
            Return m_bySequenceOrder
        End Get
        Set(ByVal Value As Byte)
            m_bySequenceOrder = Value
        End Set
    End Property

    Public Property ApprovalDetailId() As Guid
        Get
            Return m_gudApprovalDetailId
        End Get
        Set(ByVal Value As Guid)
            m_gudApprovalDetailId = Value
        End Set
    End Property

#End Region

#Region "Functions"
    ''' <summary>
    ''' Loads the referenced detail through AccountExpenseDetails.GetById and caches it, so later
    ''' changes to AccountExpenseDetailId do not reload it.
    ''' </summary>
    Public Function AccountExpenseDetail() As AccountExpenseDetail
        If m_objAccountExpenseDetail Is Nothing Then
            Dim objAccountExpenseDetails As New AccountExpenseDetails
            m_objAccountExpenseDetail = CType(objAccountExpenseDetails.GetById(m_gudAccountExpenseDetailId.ToString), AccountExpenseDetail)
        End If
        Return m_objAccountExpenseDetail
    End Function

    Public Function ApprovedBy() As Employee
        If m_objApprovedBy Is Nothing Then
            Dim objEmployees As New Employees
            m_objApprovedBy = CType(objEmployees.GetById(m_gudApprovedById.ToString), Employee)
        End If
        Return m_objApprovedBy
    End Function

    ''' <summary>
    ''' Takes only the first entry from Utilities.GetStatus; an empty list leaves the cache Nothing,
    ''' so the next call queries again.
    ''' </summary>
    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrStatus As New ArrayList
            arrStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arrStatus.Count > 0 Then
                m_objStatus = CType(arrStatus.Item(0), Status)
            End If
        End If
        Return m_objStatus
    End Function

    Public Function Project() As Project
        If m_objProject Is Nothing Then
            Dim objProjects As New Projects
            m_objProject = CType(objProjects.GetById(m_gudProjectId.ToString), Project)
        End If
        Return m_objProject
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccounts As New Accounts
            m_objAccount = CType(objAccounts.GetById(m_gudAccountId.ToString), Account)
        End If
        Return m_objAccount
    End Function

    Public Function AccountExpense() As AccountExpense
        If m_objAccountExpense Is Nothing Then
            Dim objAccountExpenses As New AccountExpenses
            m_objAccountExpense = CType(objAccountExpenses.GetById(m_gudAccountExpenseId.ToString), AccountExpense)
        End If
        Return m_objAccountExpense
    End Function

    ''' <summary>
    ''' Uses the ApprovalDetial and ApprovalDetials types as named and caches the result like the
    ''' other lookups.
    ''' </summary>
    Public Function ApprovalDetail() As ApprovalDetial
        If m_objApprovalDetail Is Nothing Then
            Dim objApprovalDetials As New ApprovalDetials
            m_objApprovalDetail = CType(objApprovalDetials.GetById(m_gudApprovalDetailId.ToString), ApprovalDetial)
        End If
        Return m_objApprovalDetail
    End Function

#End Region

    ''' <summary>
    ''' Lets shared BaseRecord code assign the primary key; only AccountExpenseDetailApprovalId is
    ''' set.
    ''' </summary>
    Public Overloads Overrides Sub SetId(PKId As Guid)
        AccountExpenseDetailApprovalId = PKId
    End Sub

    ''' <summary>
    ''' Without bClone this returns a fresh record with constructor defaults only. With bClone the
    ''' fresh record goes to the inherited Clone as a BaseRecord and is cast back.
    ''' </summary>
    Public Overloads Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim objCopy As New AccountExpenseDetailApproval
        If bClone Then
            Dim objRecord As BaseRecord = objCopy
            Clone(objRecord)
            objCopy = CType(objRecord, AccountExpenseDetailApproval)
        End If
        Return objCopy
    End Function

    ''' <summary>
    ''' Names the collection class that handles lookups for this record type.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "AccountExpenseDetailApprovals"
    End Function

End Class
