Imports TTS
Imports System
Namespace Global.TTS
    ''' <summary>
    ''' A time-off policy record that maps to tblTimeOffPolicy. It holds the column values and loads
    ''' the related status, employee and account records on demand.
    ''' </summary>
    Public Class TimeOffPolicy
        Inherits BaseRecord

        Private m_gudTimeOffPolicyId As Guid
        Private m_strName As String = ""
        ''' <summary>
        ''' Guid fields start as Guid.Empty until set. Dates start at 1/1/1900, the same value the
        ''' audit search code treats as "no date".
        ''' </summary>
        Private m_gudStatusId As Guid
        Private m_dtStatusChangeDate As DateTime = #1/1/1900#
        Private m_dtCreationDate As DateTime = #1/1/1900#
        Private m_gudCreatedById As Guid
        Private m_dtModificationDate As DateTime = #1/1/1900#
        Private m_gudModifyById As Guid
        Private m_gudAccountId As Guid

        ''' <summary>
        ''' Caches for the lookup functions below. Each stays Nothing until its function first finds
        ''' a record.
        ''' </summary>
        Dim m_objStatus As Status
        Dim m_objCreatedBy As Employee
        Dim m_objModifyBy As Employee
        Dim m_objAccount As Account

        ''' <summary>
        ''' The base constructor runs first, then the table and key names are set. The base can then
        ''' target tblTimeOffPolicy by TimeOffPolicyId.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyBase.m_strTableName = "tblTimeOffPolicy"
            MyBase.m_strPrimaryFieldName = "TimeOffPolicyId"
        End Sub

        Public Property TimeOffPolicyId() As Guid
            Get
                TimeOffPolicyId = m_gudTimeOffPolicyId
            End Get
            Set(ByVal Value As Guid)
                m_gudTimeOffPolicyId = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Name = m_strName
            End Get
            Set(ByVal Value As String)
                m_strName = Value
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

        Public Property AccountId() As Guid
            Get
                AccountId = m_gudAccountId
            End Get
            Set(ByVal Value As Guid)
                m_gudAccountId = Value
            End Set
        End Property

        ''' <summary>
        ''' Looks up the status by StatusId and keeps the first match. If none is found the cache
        ''' stays Nothing and the next call queries again. Once found, later changes to StatusId are
        ''' not reflected.
        ''' </summary>
        Public Function Status() As Status
            If m_objStatus Is Nothing Then
                Dim arrStatus As New ArrayList
                arrStatus = Utilities.GetStatus(m_gudStatusId.ToString, True, False, "")
                If arrStatus.Count > 0 Then m_objStatus = arrStatus(0)
            End If
            Return m_objStatus
        End Function

        ''' <summary>
        ''' Loaded once through Employees.GetById, with the id passed as text. Setting CreatedById
        ''' afterwards still returns the cached employee.
        ''' </summary>
        Public Function CreatedBy() As Employee
            If m_objCreatedBy Is Nothing Then
                Dim objEmployees As New Employees()
                m_objCreatedBy = objEmployees.GetById(m_gudCreatedById.ToString)
            End If
            Return m_objCreatedBy
        End Function

        ''' <summary>
        ''' Same caching as CreatedBy, keyed on ModifyById.
        ''' </summary>
        Public Function ModifyBy() As Employee
            If m_objModifyBy Is Nothing Then
                Dim objEmployees As New Employees()
                m_objModifyBy = objEmployees.GetById(m_gudModifyById.ToString)
            End If
            Return m_objModifyBy
        End Function

        ''' <summary>
        ''' Same caching as CreatedBy, keyed on AccountId and resolved through Accounts.
        ''' </summary>
        Public Function Account() As Account
            If m_objAccount Is Nothing Then
                Dim objAccounts As New Accounts()
                m_objAccount = objAccounts.GetById(m_gudAccountId.ToString)
            End If
            Return m_objAccount
        End Function

        ''' <summary>
        ''' Lets base-class code assign a new primary key without knowing this class's property
        ''' name.
        ''' </summary>
        Public Overrides Sub SetId(ByVal PKId As System.Guid)
            TimeOffPolicyId = PKId
        End Sub

        ''' <summary>
        ''' Always returns a new TimeOffPolicy. Only when bClone is set is it passed to Clone;
        ''' otherwise it holds just the constructor defaults.
        ''' </summary>
        Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
            Dim objTimeOffPolicy As New TimeOffPolicy()

            If bClone Then
                Clone(objTimeOffPolicy)
            End If

            Return objTimeOffPolicy
        End Function

        ''' <summary>
        ''' Names the collection class, the same TimeOffPolicys that TimeOffPolicyDetial uses to
        ''' load a policy by id.
        ''' </summary>
        Public Overrides Function GetTableLevelClassName() As String
            Return "TimeOffPolicys"
        End Function

    End Class
End Namespace
