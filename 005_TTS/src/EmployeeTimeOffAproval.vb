' Holds one row of tblEmployeeTimeOffAproval: an entry that points at an EmployeeTimeOff through
' EmployeeTimeOffId and records who approved or rejected it and when, with comments and a
' SequenceOrder. It follows the same BaseRecord pattern as EmployeeTimeOff. The constructor fixes
' the table and key names, properties hold raw column values, and functions resolve Guid
' references into objects cached on first call. The SetId, Copy and GetTableLevelClassName
' overrides give the inherited code the key, new instances and the EmployeeTimeOffAprovals
' collection name.
Imports System.Data.SqlClient
Imports TTSLEncryption.Encryption


Public Class EmployeeTimeOffAproval
    Inherits BaseRecord

    ''' <summary>
    ''' Primary key of this approval row, set through the property or SetId; EmployeeTimeOffId below
    ''' is the separate link to the time-off record.
    ''' </summary>
    Private m_gudEmployeeTimeOffAprovalId As Guid

    Private m_gudEmployeeTimeOffId As Guid
    Private m_gudApprovedById As Guid
    ''' <summary>
    ''' ApprovedOn and RejectedOn both start at 1 January 1900. An entry that was never approved or
    ''' rejected still reads as that date, and nothing here keeps the approval and rejection fields
    ''' exclusive of each other.
    ''' </summary>
    Private m_dtApprovedOn As Date = #1/1/1900#
    Private m_gudRejectedById As Guid
    Private m_dtRejectedOn As Date = #1/1/1900#
    Private m_strComments As String = ""
    Private m_gudStatusId As Guid
    Private m_dtStatusChangeDate As Date = #1/1/1900#
    Private m_dtCreationDate As Date = #1/1/1900#
    Private m_gudCreatedById As Guid
    Private m_dtModificationDate As Date = #1/1/1900#
    Private m_gudModifyById As Guid
    Private m_gudAccountId As Guid
    ''' <summary>
    ''' Defaults to 0; nothing in this class sorts by it or checks it against other approval rows.
    ''' </summary>
    Private m_intSequenceOrder As Integer = 0

    ''' <summary>
    ''' Lazy caches, each filled on the first call of its function that gets a result. No Id setter
    ''' resets them.
    ''' </summary>
    Private m_objEmployeeTimeOff As EmployeeTimeOff
    Private m_objApprovedBy As Employee
    Private m_objRejectedBy As Employee
    Private m_objStatus As Status
    Private m_objCreatedBy As Employee
    Private m_objModifyBy As Employee
    Private m_objAccount As Account

    Public Sub New()
        MyBase.New()
        'set the table name
        m_strTableName = "tblEmployeeTimeOffAproval"
        m_strPrimaryFieldName = "EmployeeTimeOffAprovalId"
    End Sub

    Public Property EmployeeTimeOffAprovalId() As Guid
        Get
            EmployeeTimeOffAprovalId = m_gudEmployeeTimeOffAprovalId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeTimeOffAprovalId = Value
        End Set
    End Property

    Public Property SequenceOrder() As Integer
        Get
            SequenceOrder = m_intSequenceOrder
        End Get
        Set(ByVal Value As Integer)
            m_intSequenceOrder = Value
        End Set
    End Property

    Public Property EmployeeTimeOffId() As Guid
        Get
            EmployeeTimeOffId = m_gudEmployeeTimeOffId
        End Get
        Set(ByVal Value As Guid)
            m_gudEmployeeTimeOffId = Value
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

    Public Property ApprovedOn() As Date
        Get
            ApprovedOn = m_dtApprovedOn
        End Get
        Set(ByVal Value As Date)
            m_dtApprovedOn = Value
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

    Public Property RejectedOn() As Date
        Get
            RejectedOn = m_dtRejectedOn
        End Get
        Set(ByVal Value As Date)
            m_dtRejectedOn = Value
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

    Public Property StatusId() As Guid
        Get
            StatusId = m_gudStatusId
        End Get
        Set(ByVal Value As Guid)
            m_gudStatusId = Value
        End Set
    End Property

    Public Property StatusChangeDate() As Date
        Get
            StatusChangeDate = m_dtStatusChangeDate
        End Get
        Set(ByVal Value As Date)
            m_dtStatusChangeDate = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            CreationDate = m_dtCreationDate
        End Get
        Set(ByVal Value As Date)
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

    Public Property ModificationDate() As Date
        Get
            ModificationDate = m_dtModificationDate
        End Get
        Set(ByVal Value As Date)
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

    Public Property AccountId() As Guid
        Get
            AccountId = m_gudAccountId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountId = Value
        End Set
    End Property

    Public Function EmployeeTimeOff() As EmployeeTimeOff
        ' Loads the parent through EmployeeTimeOffs using the Guid's string form. The returned
        ' object keeps its own caches, separate from any other EmployeeTimeOff instance already
        ' loaded for the same Id.
        If m_objEmployeeTimeOff Is Nothing Then
            Dim objToRet As New EmployeeTimeOffs
            m_objEmployeeTimeOff = objToRet.GetById(m_gudEmployeeTimeOffId.ToString)
        End If

        EmployeeTimeOff = m_objEmployeeTimeOff
    End Function

    Public Function ApprovedBy() As Employee
        ' ApprovedBy and RejectedBy look up different Ids. When the matching Guid was never set,
        ' the lookup is still made with Guid.Empty's string, and a Nothing result is retried on
        ' every call.
        If m_objApprovedBy Is Nothing Then
            Dim objEmployee As New Employees
            m_objApprovedBy = objEmployee.GetById(m_gudApprovedById.ToString)
        End If

        ApprovedBy = m_objApprovedBy
    End Function

    Public Function RejectedBy() As Employee
        If m_objRejectedBy Is Nothing Then
            Dim objEmployee As New Employees
            m_objRejectedBy = objEmployee.GetById(m_gudRejectedById.ToString)
        End If

        RejectedBy = m_objRejectedBy
    End Function

    Public Function Status() As Status
        If m_objStatus Is Nothing Then
            Dim arrRet As New ArrayList
            ' Only the first entry of the returned list is used. An empty list leaves the cache
            ' Nothing, so each later call repeats the GetStatus query.
            arrRet = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
            If arrRet.Count > 0 Then
                m_objStatus = arrRet(0)
            End If
        End If

        Status = m_objStatus
    End Function

    Public Function CreatedBy() As Employee
        If m_objCreatedBy Is Nothing Then
            Dim obj As New Employees
            m_objCreatedBy = obj.GetById(m_gudCreatedById.ToString)
        End If

        CreatedBy = m_objCreatedBy
    End Function

    Public Function ModifyBy() As Employee
        If m_objModifyBy Is Nothing Then
            Dim obj As New Employees
            m_objModifyBy = obj.GetById(m_gudModifyById.ToString)
        End If

        ModifyBy = m_objModifyBy
    End Function

    Public Function Account() As Account
        If m_objAccount Is Nothing Then
            Dim objAccount As New Accounts
            m_objAccount = objAccount.GetById(m_gudAccountId.ToString)
        End If

        Account = m_objAccount
    End Function


    ''' <summary>
    ''' Writes the given key into EmployeeTimeOffAprovalId. EmployeeTimeOffId and the other Guids
    ''' stay unchanged.
    ''' </summary>
    Public Overrides Sub SetId(ByVal PKId As Guid)
        EmployeeTimeOffAprovalId = PKId
    End Sub

    ''' <summary>
    ''' The result is always a new EmployeeTimeOffAproval built by the constructor. When bClone is
    ''' True it is passed to the inherited Clone before being returned as Object.
    ''' </summary>
    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim obj As New EmployeeTimeOffAproval

        If bClone Then
            Clone(obj)
        End If

        Copy = obj
    End Function

    ''' <summary>
    ''' Names the matching collection class, the way EmployeeTimeOff names EmployeeTimeOffs.
    ''' </summary>
    Public Overrides Function GetTableLevelClassName() As String
        Return "EmployeeTimeOffAprovals"
    End Function
End Class
